Imports System.IO
Imports System.Text
Imports System.Web.HttpContext
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports MinoLix.Web.Views
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Presenters
Imports System.Configuration

Partial Public Class mobile_Obsalia_user_step3

    Inherits MinoLix.Web.UI.BasePage
    Implements IMembershipView
    Implements IStep3View

    ''' <summary>
    ''' Starts at -1 on every request because each request builds a new page instance;
    ''' btnSubmit_Click treats -1 after SavePageData as a failed save, whether the presenter
    ''' reported -1 or never set SaveCartID.
    ''' </summary>
    Private _saveCartID As Integer = -1
    Private _isExistingUser As Boolean
    ''' <summary>
    ''' Holds the UserInformation handed back through LoginUserInformation; it is replaced only when
    ''' the value passed in is not Nothing.
    ''' </summary>
    Private _userProfile As MinoLix.Web.BusinessObjects.UserInformation
    Private _submissionResult As SubmissionInformation
    Private _userID As String
    ''' <summary>
    ''' The backing fields for UserID, CartID, UniqueIdentifierID and PromotionID act as per-request
    ''' caches in front of ViewState.
    ''' </summary>
    Private _cartID As Integer
    Private _uniqueIdentifierID As Integer
    Private _promotionID As Integer

    ''' <summary>
    ''' Read once per page instance from the UploadPath app setting, with a fixed subfolder
    ''' appended. Every per-user folder is built as this root, then the login name, "/", CartID and
    ''' "/". Upload, listing and delete all depend on that exact layout.
    ''' </summary>
    Private _uploadRootDirectory As String = ConfigurationManager.AppSettings("UploadPath") & "Obsalia/"
    ''' <summary>
    ''' Both presenters receive this page as their view and return results by setting the write-only
    ''' view properties below.
    ''' </summary>
    Private _membershipPresenter As MembershipPresenter
    Private _step3Presenter As Step3Presenter

#Region "Page"

    ''' <summary>
    ''' Load reads CartID and PromotionID from this profile on every request.
    ''' </summary>
    Protected ReadOnly Property Profile() As ProfileCommon
        Get
            Return Context.Profile
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Obsalia_User_Step3_Error(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Error
        'Unhandled Error
    End Sub

    ''' <summary>
    ''' Init runs before Load and before postback event handlers, so the presenters exist by the
    ''' time LoadPageData or any button handler uses them.
    ''' </summary>
    Protected Sub Obsalia_User_Step3_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        _membershipPresenter = New MembershipPresenter(Me)
        _step3Presenter = New Step3Presenter(Me)
    End Sub

    ''' <summary>
    ''' Authenticated users need a positive cart and a positive promotion in their profile.
    ''' Response.Redirect with one argument ends the response, so a redirect to rewardstatus.aspx
    ''' stops the handler at that point.
    ''' </summary>
    Protected Sub Obsalia_User_Step3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The decoded site name is joined directly to the fixed suffix, with no separator added.
        Page.Title = Server.UrlDecode(ConfigurationManager.AppSettings("WebSiteName")) & "Terms and Conditions"

        If Request.IsAuthenticated Then
            If Profile.CartID > 0 Then
                ' The setter also writes ViewState, so later reads of CartID on this request
                ' return the profile value.
                Me.CartID = Profile.CartID
            Else
                Current.Response.Redirect("rewardstatus.aspx")
            End If

            If Profile.PromotionID > 0 Then
                Me.PromotionID = Profile.PromotionID
            Else
                Current.Response.Redirect("rewardstatus.aspx")
            End If

            ' Saved data is loaded only on the first GET. On postbacks, control state comes from
            ' ViewState and from the event handlers instead.
            If Not Page.IsPostBack Then
                LoadPageData()
            End If
        Else
            ' The user is not authenticated
            Current.Response.Redirect("~/Obsalia/Login.aspx", True)
            Current.ApplicationInstance.CompleteRequest()
        End If
    End Sub

#End Region

#Region " User Selections "

    ''' <summary>
    ''' Marks "online" as the chosen method. It sets hdOptIn to "1", which ValidatePageData and
    ''' SavePageData both parse, shows the receipt rows and enables submit. DisplaySavedSelections
    ''' also calls it with Nothing arguments, so it must not use sender or e.
    ''' </summary>
    Protected Sub lbtnOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Select Option
        tdOnline.Attributes("class") = "logobgsel"
        tdOnline.Style("border-bottom") = "solid 1px #0169b2"
        tdOnline.Style("border-top") = "solid 1px #0169b2"

        'Deselect Options
        tdFax.Attributes("class") = "logobg"
        tdFax.Style("border-bottom") = "solid 1px LightGrey"
        tdFax.Style("border-top") = "solid 1px LightGrey"

        tdMail.Attributes("class") = "logobg"
        tdMail.Style("border-bottom") = "solid 1px LightGrey"
        tdMail.Style("border-top") = "solid 1px LightGrey"

        'Set Option Selected
        hdOptIn.Value = "1"

        ' An empty display style lets the rows fall back to their default display, which shows the
        ' upload area only for the online method.
        trReceipt1.Style("display") = String.Empty
        trReceipt2.Style("display") = String.Empty
        trReceipt3.Style("display") = String.Empty
        trReceipt4.Style("display") = String.Empty
        trReceipt5.Style("display") = String.Empty

        ' Within this class, submit is enabled only by the three method handlers.
        btnSubmit.CssClass = "michbtnbg roundedCorners"
        btnSubmit.Enabled = True

    End Sub

    ''' <summary>
    ''' Same pattern as the online handler, with hdOptIn set to "2". Hiding the receipt rows is only
    ''' a style change: receipt link buttons stay visible, so SavePageData still sends any uploaded
    ''' paths.
    ''' </summary>
    Protected Sub lbtnFax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Deselect Option
        tdOnline.Attributes("class") = "logobg"
        tdOnline.Style("border-bottom") = "solid 1px LightGrey"
        tdOnline.Style("border-top") = "solid 1px LightGrey"

        'Select Option
        tdFax.Attributes("class") = "logobgsel"
        tdFax.Style("border-bottom") = "solid 1px #0169b2"
        tdFax.Style("border-top") = "solid 1px #0169b2"

        'Deselect Option
        tdMail.Attributes("class") = "logobg"
        tdMail.Style("border-bottom") = "solid 1px LightGrey"
        tdMail.Style("border-top") = "solid 1px LightGrey"

        'Set Option Selected
        hdOptIn.Value = "2"

        trReceipt1.Style("display") = "none"
        trReceipt2.Style("display") = "none"
        trReceipt3.Style("display") = "none"
        trReceipt4.Style("display") = "none"
        trReceipt5.Style("display") = "none"

        btnSubmit.CssClass = "michbtnbg roundedCorners"
        btnSubmit.Enabled = True

    End Sub

    ''' <summary>
    ''' Same pattern, with hdOptIn set to "3"; it also hides the receipt rows.
    ''' </summary>
    Protected Sub lbtnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Deselect Options
        tdOnline.Attributes("class") = "logobg"
        tdOnline.Style("border-bottom") = "solid 1px LightGrey"
        tdOnline.Style("border-top") = "solid 1px LightGrey"

        tdFax.Attributes("class") = "logobg"
        tdFax.Style("border-bottom") = "solid 1px LightGrey"
        tdFax.Style("border-top") = "solid 1px LightGrey"

        'Select Option
        tdMail.Attributes("class") = "logobgsel"
        tdMail.Style("border-bottom") = "solid 1px #0169b2"
        tdMail.Style("border-top") = "solid 1px #0169b2"

        'Set Option Selected
        hdOptIn.Value = "3"

        trReceipt1.Style("display") = "none"
        trReceipt2.Style("display") = "none"
        trReceipt3.Style("display") = "none"
        trReceipt4.Style("display") = "none"
        trReceipt5.Style("display") = "none"

        btnSubmit.CssClass = "michbtnbg roundedCorners"
        btnSubmit.Enabled = True

    End Sub

    ''' <summary>
    ''' Validates, then saves through the presenter, then checks _saveCartID, which must have been
    ''' set during SaveData. A value of -1 sends an error email and shows a popup. Any other value
    ''' moves on to terms.aspx, and the scr, rbc, slid and tbid query values are forwarded only when
    ''' scr is "1".
    ''' </summary>
    Protected Sub btnSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ValidatePageData() Then
            SavePageData()

            If _saveCartID = -1 Then
                Dim ex As New Exception("Stored procedure returned -1.")
                Diagnostics.CurrentContext.SendErrorEmail(ex)
                ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.Ok, GenericPopupMobile.PopUpIcon.Error, "Save Page Data", "An error occurred while attempting to save the page data.", String.Empty, String.Empty)
            Else
                If Request.QueryString("scr") = "1" Then
                    Response.Redirect("terms.aspx" & "?scr=1" & "&rbc=" & Request.QueryString("rbc") & "&slid=" & Request.QueryString("slid") & "&tbid=" & Request.QueryString("tbid"))
                    Current.ApplicationInstance.CompleteRequest()
                Else
                    Response.Redirect("terms.aspx")
                    Current.ApplicationInstance.CompleteRequest()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns to step 2 without saving the current selections.
    ''' </summary>
    Protected Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Response.Redirect("step2.aspx")
    End Sub

#End Region

#Region " Upload File Button "

    ''' <summary>
    ''' Each of the three slots is processed on its own, and slots with no posted file are skipped.
    ''' A rejected file only shows a popup, and the remaining slots still run. The file links are
    ''' then rebuilt from what is on disk.
    ''' </summary>
    Protected Sub btnUpload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUpload.Click
        FileUpload(1, flReceipt1, lbtnReceipt1, ibtnDeleteReceipt1, UploadStatusLabel1)
        FileUpload(2, flReceipt2, lbtnReceipt2, ibtnDeleteReceipt2, UploadStatusLabel2)
        FileUpload(3, flReceipt3, lbtnReceipt3, ibtnDeleteReceipt3, UploadStatusLabel3)
        LoadFilesForRebate()
    End Sub

#End Region

#Region " Remove File Links "

    ''' <summary>
    ''' CommandArgument holds the full file path that LoadFilesForRebate assigned. The delete runs
    ''' only while the slot is in link mode.
    ''' </summary>
    Protected Sub ibtnDeleteReceipt1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnDeleteReceipt1.Click
        If lbtnReceipt1.Visible = True AndAlso lbtnReceipt1.CommandArgument IsNot String.Empty Then
            DeleteUploadedFile(lbtnReceipt1.CommandArgument)
        End If
    End Sub

    Protected Sub ibtnDeleteReceipt2_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnDeleteReceipt2.Click
        If lbtnReceipt2.Visible = True AndAlso lbtnReceipt2.CommandArgument IsNot String.Empty Then
            DeleteUploadedFile(lbtnReceipt2.CommandArgument)
        End If
    End Sub

    Protected Sub ibtnDeleteReceipt3_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ibtnDeleteReceipt3.Click
        If lbtnReceipt3.Visible = True AndAlso lbtnReceipt3.CommandArgument IsNot String.Empty Then
            DeleteUploadedFile(lbtnReceipt3.CommandArgument)
        End If
    End Sub

#End Region

#Region " IMembershipView "

    Public WriteOnly Property IsExistingUser() As Boolean Implements IMembershipView.IsExistingUser
        Set(ByVal value As Boolean)
            _isExistingUser = value
        End Set
    End Property

    Public WriteOnly Property LoginResult() As UserLogin Implements IMembershipView.LoginResult
        Set(ByVal value As UserLogin)

        End Set
    End Property

    ''' <summary>
    ''' A Nothing value is ignored, which keeps any earlier profile and UserID. Setting UserID
    ''' persists it to ViewState, where SavePageData can read it on a later postback.
    ''' </summary>
    Public WriteOnly Property LoginUserInformation() As MinoLix.Web.BusinessObjects.UserInformation Implements IMembershipView.LoginUserInformation
        Set(ByVal value As MinoLix.Web.BusinessObjects.UserInformation)
            If value IsNot Nothing Then
                _userProfile = value
                Me.UserID = value.UserID
            End If
        End Set
    End Property

    Public WriteOnly Property GetTermsAndConditions() As MinoLix.Web.BusinessObjects.WebsiteInformation Implements IMembershipView.GetTermsAndConditions
        Set(ByVal value As MinoLix.Web.BusinessObjects.WebsiteInformation)

        End Set
    End Property

    ''' <summary>
    ''' Forwarded into UniqueIdentifierID, which also persists to ViewState.
    ''' </summary>
    Public WriteOnly Property LoginUserUID() As Integer Implements IMembershipView.LoginUserUID
        Set(ByVal value As Integer)
            Me.UniqueIdentifierID = value
        End Set
    End Property

#End Region

#Region " IStep3View "

    ''' <summary>
    ''' btnSubmit_Click compares this value with -1 right after SavePageData.
    ''' </summary>
    Public WriteOnly Property SaveCartID() As Integer Implements IStep3View.SaveCartID
        Set(ByVal value As Integer)
            _saveCartID = value
        End Set
    End Property

    ''' <summary>
    ''' Selections are replayed only when both ids are positive. For example, CartID 12 with
    ''' SubmitMethodID 0 restores nothing. An id of 4 passes this check, but DisplaySavedSelections
    ''' matches no method for it and still reloads the files.
    ''' </summary>
    Public WriteOnly Property SavedData() As Step3Values Implements IStep3View.SavedData
        Set(ByVal value As Step3Values)
            If value.CartID > 0 AndAlso value.SubmitMethodID > 0 Then
                DisplaySavedSelections(value)
            End If
        End Set
    End Property

    Public WriteOnly Property SubmissionResult() As SubmissionInformation Implements IStep3View.SubmissionResult
        Set(ByVal value As SubmissionInformation)
            _submissionResult = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-implemented, with no page logic behind it.
    ''' </summary>
    Public Property SoccerLeagueDetails() As SoccerLeague Implements IStep3View.SoccerLeagueDetails

#End Region

#Region " Properties "

    ''' <summary>
    ''' In VB, a Nothing string compares equal to "", so both an unset field and an empty field fall
    ''' back to ViewState. The fallback matters on postbacks, because the field starts empty on each
    ''' request.
    ''' </summary>
    Public Property UserID() As String
        Get
            If _userID = "" Then
                _userID = Me.ViewState("UserID")
            End If
            Return _userID
        End Get
        Set(ByVal value As String)
            _userID = value
            Me.ViewState("UserID") = value
        End Set
    End Property

    ''' <summary>
    ''' For an Integer, "= Nothing" means "= 0", so a CartID of 0 always triggers a reload from
    ''' ViewState. A missing ViewState entry converts to 0.
    ''' </summary>
    Public Property CartID() As Integer
        Get
            If _cartID = Nothing Then
                _cartID = Me.ViewState("CartID")
            End If
            Return _cartID
        End Get
        Set(ByVal value As Integer)
            _cartID = value
            Me.ViewState("CartID") = value
        End Set
    End Property

    ''' <summary>
    ''' Same ViewState-backed caching as CartID, where 0 counts as unset.
    ''' </summary>
    Public Property UniqueIdentifierID() As Integer
        Get
            If _uniqueIdentifierID = Nothing Then
                _uniqueIdentifierID = Me.ViewState("UniqueIdentifierID")
            End If
            Return _uniqueIdentifierID
        End Get
        Set(ByVal value As Integer)
            _uniqueIdentifierID = value
            Me.ViewState("UniqueIdentifierID") = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern: the PromotionID set in Load is cached here and in ViewState.
    ''' </summary>
    Public Property PromotionID() As Integer
        Get
            If _promotionID = Nothing Then
                _promotionID = Me.ViewState("PromotionID")
            End If
            Return _promotionID
        End Get
        Set(ByVal value As Integer)
            _promotionID = value
            Me.ViewState("PromotionID") = value
        End Set
    End Property

#End Region

#Region " Page Data "

    ''' <summary>
    ''' The order of calls matters. The membership lookup runs first so that UserID and the profile
    ''' are set through the view properties. Terms are then fetched by PromotionID and saved data by
    ''' CartID. The final LoadFilesForRebate runs whether or not saved selections were replayed, so
    ''' file links appear even for a cart with no saved method.
    ''' </summary>
    Protected Sub LoadPageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "LoadPageData", String.Empty)

        ' The lookup uses the authenticated login name, with a Committed status.
        Dim _userLogin As New UserLogin
        _userLogin.LoginName = Page.User.Identity.Name
        _userLogin.LoginStatus = UserLogin.Status.Committed
        _membershipPresenter.GetExistingUserInformation(_userLogin)

        _step3Presenter.GetTermsAndConditions(PromotionID)

        _step3Presenter.LoadSavedData(CartID)
        LoadFilesForRebate()
    End Sub

    Protected Sub SavePageData()
        Diagnostics.CurrentContext.AddTraceInfo(Me.GetType().Name, "SavePageData", String.Empty)

        ' Builds the save request entirely from the page's current state.
        Dim _step3Values As New Step3Values()

        Dim hasFiles As Boolean = False

        _step3Values.CartID = Me.CartID
        _step3Values.UserID = Me.UserID

        ' A slot's path is sent only when its link button is visible and has a path. Otherwise the
        ' slot is sent as an empty string. Link visibility is refreshed from disk after every
        ' upload or delete, so these values mirror the folder as of the last refresh.
        If lbtnReceipt1.Visible Then
            If lbtnReceipt1.CommandArgument IsNot String.Empty Then
                _step3Values.UploadDocument1 = lbtnReceipt1.CommandArgument
                hasFiles = True
            Else
                _step3Values.UploadDocument1 = String.Empty
            End If
        Else
            _step3Values.UploadDocument1 = String.Empty
        End If

        If lbtnReceipt2.Visible Then
            If lbtnReceipt2.CommandArgument IsNot String.Empty Then
                _step3Values.UploadDocument2 = lbtnReceipt2.CommandArgument
                hasFiles = True
            Else
                _step3Values.UploadDocument2 = String.Empty
            End If
        Else
            _step3Values.UploadDocument2 = String.Empty
        End If

        If lbtnReceipt3.Visible Then
            If lbtnReceipt3.CommandArgument IsNot String.Empty Then
                _step3Values.UploadDocument3 = lbtnReceipt3.CommandArgument
                hasFiles = True
            Else
                _step3Values.UploadDocument3 = String.Empty
            End If
        Else
            _step3Values.UploadDocument3 = String.Empty
        End If

        ' Integer.Parse throws on a non-numeric hidden value, and ValidatePageData has already
        ' parsed the same value. Validation rejects 0, so any value other than 1 or 2 (for example
        ' "3") is saved as mail, method 3.
        If Integer.Parse(hdOptIn.Value) = 1 Then ' online
            _step3Values.SubmitMethodID = 1

        ElseIf Integer.Parse(hdOptIn.Value) = 2 Then ' fax
            _step3Values.SubmitMethodID = 2

        Else ' 3 - mail (default)
            _step3Values.SubmitMethodID = 3

        End If

        _step3Values.CreateUser = Page.User.Identity.Name

        ' SaveData is expected to report back through SaveCartID during this call, because
        ' btnSubmit_Click reads _saveCartID immediately afterwards.
        _step3Presenter.SaveData(_step3Values)
    End Sub

    ''' <summary>
    ''' Reuses the click handlers so that styles, row visibility, hdOptIn and the submit button end
    ''' up the same as after a real click. An unknown method id leaves the controls as they were.
    ''' </summary>
    Protected Sub DisplaySavedSelections(ByVal selections As Step3Values)

        If selections.SubmitMethodID = 1 Then    'online
            lbtnOnline_Click(Nothing, Nothing)
        ElseIf selections.SubmitMethodID = 2 Then    'fax
            lbtnFax_Click(Nothing, Nothing)
        ElseIf selections.SubmitMethodID = 3 Then
            lbtnMail_Click(Nothing, Nothing)
        End If
        LoadFilesForRebate()
    End Sub

#End Region

#Region " File Upload "

    ''' <summary>
    ''' A file is accepted only with a listed extension and a size under 2100000 bytes. It is saved
    ''' as "Document N" plus its original extension in the user/cart folder, after any earlier file
    ''' for the same slot is deleted. For example, slot 2 with "receipt.PDF" passes as ".pdf" and is
    ''' saved as "Document 2.PDF".
    ''' </summary>
    Protected Sub FileUpload(ByVal docNumber As Integer, ByVal uploadControl As System.Web.UI.WebControls.FileUpload, ByVal lnkUpload As LinkButton, ByVal btnDelete As ImageButton, ByVal statusLabel As Label)
        If uploadControl.HasFile Then
            ' The encoded name is used only for the extension check; the saved name takes its
            ' extension from the raw FileName.
            Dim filename As String = Server.HtmlEncode(uploadControl.FileName)
            Dim extension As String = Path.GetExtension(filename).ToLower
            If extension = ".jpeg" Or extension = ".doc" Or extension = ".pdf" Or extension = ".docx" Or extension = ".jpg" Or extension = ".tif" Or extension = ".xls" Or extension = ".xlsx" Or extension = ".wps" Then
                Dim filesize As Integer = uploadControl.PostedFile.ContentLength
                ' ContentLength is in bytes, so a file of 2100000 bytes or more is rejected.
                If filesize < 2100000 Then

                    Dim userStr As String = Page.User.Identity.Name & "/" & CartID
                    Dim fileStr As String

                    fileStr = "Document " & docNumber.ToString & Path.GetExtension(uploadControl.FileName)
                    ' Both branches delete and then save. In a folder that has just been created
                    ' the listing is empty, so the loop in this branch finds nothing to delete.
                    If Not Directory.Exists(_uploadRootDirectory & userStr & "/") Then
                        Directory.CreateDirectory(_uploadRootDirectory & userStr & "/")
                        Dim di As New DirectoryInfo(_uploadRootDirectory & userStr & "/")
                        For Each fi As FileInfo In di.GetFiles()
                            ' The match ignores the extension, so replacing a .pdf with a .jpg in
                            ' the same slot still leaves one file for that slot.
                            If fi.FullName.Contains("Document " & docNumber.ToString) Then
                                fi.Delete()
                            End If
                        Next
                        uploadControl.SaveAs(_uploadRootDirectory & userStr & "/" & fileStr)
                    Else
                        Dim di As New DirectoryInfo(_uploadRootDirectory & userStr & "/")
                        For Each fi As FileInfo In di.GetFiles()
                            If fi.FullName.Contains("Document " & docNumber.ToString) Then
                                fi.Delete()
                            End If
                        Next

                        uploadControl.SaveAs(_uploadRootDirectory & userStr & "/" & fileStr)
                    End If

                Else

                    ' The popup is shown, and the other slots are still processed by
                    ' btnUpload_Click.
                    ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.Ok, GenericPopupMobile.PopUpIcon.Error, "Upload Error", "Tire Purchase Info was not uploaded because it exceeds the 2 MB size limit.", String.Empty, String.Empty)
                End If
            Else

                ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.Ok, GenericPopupMobile.PopUpIcon.Error, "Upload Error", "Tire Purchase Info was not uploaded because it does not have a .doc, docx, .jpg, .pdf, .tif, .xls, .xlsx or .wps extension.", String.Empty, String.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds all three slots from the user/cart folder. Each slot is first reset to upload mode,
    ''' then switched to link-and-delete mode for each file whose path contains "Document N", with
    ''' the full path stored in CommandArgument. If several files match one slot, the last one
    ''' listed wins. If the folder does not exist, the controls keep their current state.
    ''' </summary>
    Private Sub LoadFilesForRebate()
        Dim userStr As String = Page.User.Identity.Name & "/" & CartID
        If Directory.Exists(_uploadRootDirectory & userStr & "/") Then
            Dim di As New DirectoryInfo(_uploadRootDirectory & userStr & "/")
            flReceipt1.Visible = True
            lbtnReceipt1.Visible = False
            ibtnDeleteReceipt1.Visible = False
            flReceipt2.Visible = True
            lbtnReceipt2.Visible = False
            ibtnDeleteReceipt2.Visible = False
            flReceipt3.Visible = True
            lbtnReceipt3.Visible = False
            ibtnDeleteReceipt3.Visible = False
            For Each fi As FileInfo In di.GetFiles
                If fi.FullName.Contains("Document 1") Then
                    lbtnReceipt1.Visible = True
                    lbtnReceipt1.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    ibtnDeleteReceipt1.Visible = True
                    ibtnDeleteReceipt1.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    flReceipt1.Visible = False
                End If
                If fi.FullName.Contains("Document 2") Then
                    lbtnReceipt2.Visible = True
                    lbtnReceipt2.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    ibtnDeleteReceipt2.Visible = True
                    ibtnDeleteReceipt2.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    flReceipt2.Visible = False
                End If
                If fi.FullName.Contains("Document 3") Then
                    lbtnReceipt3.Visible = True
                    lbtnReceipt3.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    ibtnDeleteReceipt3.Visible = True
                    ibtnDeleteReceipt3.CommandArgument = _uploadRootDirectory & userStr & "/" & fi.Name
                    flReceipt3.Visible = False
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A path that no longer exists is skipped silently, and the slot display is refreshed from
    ''' disk either way.
    ''' </summary>
    Protected Sub DeleteUploadedFile(ByVal fullFileName As String)
        Dim uploadedFile As New FileInfo(fullFileName)

        If uploadedFile.Exists Then
            uploadedFile.Delete()
        End If
        LoadFilesForRebate()
    End Sub

    ''' <summary>
    ''' The selected file path is passed to exporter.ashx only through Session("filepath"). The
    ''' startup script opens that handler in a new window with no query string.
    ''' </summary>
    Protected Sub accessFile(ByVal sender As Object, ByVal e As EventArgs)
        Session("filepath") = CType(sender, LinkButton).CommandArgument
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "_viewFile", "window.open('/exporter.ashx', '', '');", True)
    End Sub

    ''' <summary>
    ''' Counts errors and prefixes the count to the message. The first two checks exclude each
    ''' other, so the count is at most 1. For example, hdOptIn "1" with no receipt links visible
    ''' gives "1 error(s) found..." and a return value of False. A non-numeric hdOptIn makes
    ''' Integer.Parse throw.
    ''' </summary>
    Protected Function ValidatePageData() As Boolean
        Dim errorCount As Integer = 0
        Dim validationError As New System.Text.StringBuilder(" error(s) found.<br />Please correct the following item(s) and try again:<br /><hr />")
        If Integer.Parse(hdOptIn.Value) = 0 Then
            validationError.Append("'Online', 'Fax', or 'Mail'").Append(" is a required selection.<br />")
            errorCount += 1
        End If

        ' The online method needs at least one slot in link mode, meaning a file is present in the
        ' user/cart folder.
        If Integer.Parse(hdOptIn.Value) = 1 Then
            If lbtnReceipt1.Visible = False And lbtnReceipt2.Visible = False And lbtnReceipt3.Visible = False Then
                validationError.Append("Al least one document must be uploaded if Online method is selected.")
                errorCount += 1
            End If
        End If

        If errorCount > 0 Then
            ModalPopup.ShowPopup(GenericPopupMobile.PopUpButton.Ok, GenericPopupMobile.PopUpIcon.Error, "Validation Error", errorCount.ToString & validationError.ToString, String.Empty, String.Empty)
            Return False
        Else
            Return True
        End If
    End Function

#End Region

End Class
