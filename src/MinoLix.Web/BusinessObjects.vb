Namespace MinoLix.Web.BusinessObjects

    ''' <summary>
    ''' UserID is the text key from the Users row; MembershipPresenter reads it with ToString.
    ''' </summary>
    Public Class UserInformation
        Public Property UserID() As String
    End Class

    Public Class UserLogin

        ''' <summary>
        ''' MembershipPresenter passes the status to SQL as its name, so Committed matches the
        ''' LoginStatus text "Committed".
        ''' </summary>
        Public Enum Status
            Committed
        End Enum

        Public Property LoginName() As String
        Public Property LoginStatus() As Status
    End Class

    Public Class WebsiteInformation
        Public Property TermsAndConditions() As String
    End Class

    ''' <summary>
    ''' Mirrors the Carts columns that Step3Presenter.SaveData writes; CartID only picks the row and
    ''' is never updated.
    ''' </summary>
    Public Class Step3Values
        Public Property CartID() As Integer
        Public Property UserID() As String
        Public Property UploadDocument1() As String
        Public Property UploadDocument2() As String
        Public Property UploadDocument3() As String
        Public Property SubmitMethodID() As Integer
        Public Property CreateUser() As String
    End Class

    Public Class SubmissionInformation
    End Class

    Public Class SoccerLeague
    End Class

End Namespace
