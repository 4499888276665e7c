Imports System.IO
Imports Xunit

<Collection("Site")>
Public Class SubmitTests

    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    <Fact>
    Public Sub SubmitWithoutChoiceIsRefused()
        Dim cart As Integer = _site.NewCart()
        ' No submit method was chosen, so validation fails and nothing is written.
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("btnSubmit")

        Assert.Contains("1 error(s) found.", browser.Html)
        Assert.Contains("'Online', 'Fax', or 'Mail' is a required selection.", browser.Html)
        Assert.Equal("none|||||", _site.SavedStep3(cart))
    End Sub

    <Fact>
    Public Sub SubmitOnlineWithoutDocumentIsRefused()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("lbtnOnline").Click("btnSubmit")

        ' Online with no uploaded document is refused before anything is saved.
        Assert.Contains("least one document must be uploaded if Online method is selected.", browser.Html)
        Assert.Equal("none|||||", _site.SavedStep3(cart))
    End Sub

    <Fact>
    Public Sub SubmitSavesTheChoiceAndGoesOnToTerms()
        Dim cart As Integer = _site.NewCart()
        ' Mail is saved as method 3 along with the user and creator, and no documents.
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("lbtnMail").Click("btnSubmit")

        Assert.Equal("/terms.aspx", browser.Location)
        Assert.Equal($"3|U-{cart}|user{cart}|||", _site.SavedStep3(cart))

        cart = _site.NewCart()
        ' The step-3 query string is carried unchanged to terms, and Fax is saved as method 2.
        browser = New Browser(_site).SignIn(cart, "/step3.aspx?scr=1&rbc=R7&slid=12&tbid=4").Click("lbtnFax2").Click("btnSubmit")

        Assert.Equal("/terms.aspx?scr=1&rbc=R7&slid=12&tbid=4", browser.Location)
        Assert.StartsWith("2|", _site.SavedStep3(cart))
    End Sub

    <Fact>
    Public Sub SubmitForACartThatIsNotThereMailsTheErrorAndSaysSo()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("lbtnMail2")
        ' The cart is deleted after the page loaded, so the save updates no row, the presenter
        ' reports -1, and the error mail lands in the pickup folder App_Data/Mail.
        _site.Sql($"DELETE FROM Carts WHERE CartID = {cart}")

        browser.Click("btnSubmit")

        Assert.Contains("An error occurred while attempting to save the page data.", browser.Html)
        Dim mails As String() = Directory.GetFiles(Path.Combine(_site.Root, "App_Data", "Mail"))
        Assert.Contains(mails, Function(mail) File.ReadAllText(mail).Contains("Stored procedure returned -1."))
    End Sub

    <Fact>
    Public Sub SubmitPostedWithoutSignInSavesNothingAndGoesToLogin()
        Dim cart As Integer = _site.NewCart()
        Dim signedIn As Browser = New Browser(_site).SignIn(cart).Click("lbtnMail")
        ' A second browser with no cookies posts the signed-in page's form, so the post carries no
        ' sign-in.
        Dim stranger As New Browser(_site) With {.Response = signedIn.Response, .Html = signedIn.Html}

        stranger.Click("btnSubmit")

        Assert.Equal("/Obsalia/Login.aspx", stranger.Location)
        Assert.Equal("none|||||", _site.SavedStep3(cart))
    End Sub

    <Fact>
    Public Sub BackGoesToStep2()
        Dim browser As Browser = New Browser(_site).SignIn(_site.NewCart()).Click("btnBack")

        Assert.Equal("/step2.aspx", browser.Location)
    End Sub

End Class
