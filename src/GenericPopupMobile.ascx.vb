''' <summary>A modal box with a title, a message and the buttons asked for; OK closes it.</summary>
Partial Public Class GenericPopupMobile
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        Ok
    End Enum

    Public Enum PopUpIcon
        [Error]
    End Enum

    Public Sub ShowPopup(ByVal buttons As PopUpButton, ByVal icon As PopUpIcon, ByVal title As String, ByVal message As String, ByVal okCommand As String, ByVal cancelCommand As String)
        pnlPopup.Visible = True
        pnlPopup.CssClass = "popup popup" & icon.ToString()
        lblTitle.Text = title
        litMessage.Text = message
        btnOk.Visible = (buttons = PopUpButton.Ok)
    End Sub

End Class
