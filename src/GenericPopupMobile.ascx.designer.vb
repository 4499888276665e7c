Partial Public Class GenericPopupMobile

    Protected WithEvents pnlPopup As Global.System.Web.UI.WebControls.Panel

    Protected WithEvents lblTitle As Global.System.Web.UI.WebControls.Label

    Protected WithEvents litMessage As Global.System.Web.UI.WebControls.Literal

    Protected WithEvents btnOk As Global.System.Web.UI.HtmlControls.HtmlInputButton

End Class
