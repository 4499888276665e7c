Partial Public Class mobile_Obsalia_user_step3

    '''<summary>
    '''lbtnOnline2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnOnline2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnOnline control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnOnline As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''tdOnline control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdOnline As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''flReceipt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents flReceipt1 As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''lbtnReceipt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnReceipt1 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ibtnDeleteReceipt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibtnDeleteReceipt1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''trReceipt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trReceipt1 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''flReceipt2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents flReceipt2 As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''lbtnReceipt2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnReceipt2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ibtnDeleteReceipt2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibtnDeleteReceipt2 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''trReceipt2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trReceipt2 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''flReceipt3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents flReceipt3 As Global.System.Web.UI.WebControls.FileUpload

    '''<summary>
    '''lbtnReceipt3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnReceipt3 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''ibtnDeleteReceipt3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ibtnDeleteReceipt3 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''trReceipt3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trReceipt3 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''UploadStatusLabel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UploadStatusLabel1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UploadStatusLabel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UploadStatusLabel2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''UploadStatusLabel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UploadStatusLabel3 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''trReceipt4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trReceipt4 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''btnUpload control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUpload As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''trReceipt5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents trReceipt5 As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''lbtnFax2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnFax2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnFax As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''tdFax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdFax As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''lbtnMail2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnMail2 As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''lbtnMail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbtnMail As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''tdMail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tdMail As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''btnBack control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBack As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnSubmit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSubmit As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''UpdatePanel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''UpdateProgress2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdateProgress2 As Global.System.Web.UI.UpdateProgress

    '''<summary>
    '''hdOptIn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hdOptIn As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''ModalPopup control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ModalPopup As Global.GenericPopupMobile

End Class
