Imports System.Net
Imports Xunit

<Collection("Site")>
Public Class OpenStep3Tests

    Private ReadOnly _site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    <Fact>
    Public Sub OpenWithoutSigningInRedirectsToSignIn()
        ' Nothing signs in first, so step 3 answers 302 to the sign-in page; Browser follows no
        ' redirects, which lets the status and Location be checked.
        Dim browser As Browser = New Browser(_site).Open("/step3.aspx")

        Assert.Equal(HttpStatusCode.Found, browser.Response.StatusCode)
        Assert.Equal("/Obsalia/Login.aspx", browser.Location)
    End Sub

    <Fact>
    Public Sub OpenWithoutCartRedirectsToRewardStatus()
        Dim browser As New Browser(_site)
        ' The query names no cart, so Val gives 0, the profile's CartID is 0, and step 3 sends the
        ' user on to reward status.
        browser.Open("/Obsalia/Login.aspx?user=nocart&promotion=1").Open("/step3.aspx")

        Assert.Equal("/rewardstatus.aspx", browser.Location)
    End Sub

    <Fact>
    Public Sub OpenRestoresTheCartsSavedChoice()
        ' NewCart("2") stores submit method 2, which step 3 restores as Fax selected, hdOptIn 2
        ' and the receipt rows hidden.
        Dim browser As Browser = New Browser(_site).SignIn(_site.NewCart("2"))

        Assert.Equal(HttpStatusCode.OK, browser.Response.StatusCode)
        Assert.Matches("id=""tdFax"" class=""logobgsel""", browser.Html)
        Assert.Matches("id=""tdOnline"" class=""logobg""", browser.Html)
        Assert.Matches("name=""hdOptIn"" value=""2""", browser.Html)
        Assert.Matches("id=""trReceipt1"" style=""display:\s*none", browser.Html)
    End Sub

    <Fact>
    Public Sub ChoosingOnlineShowsTheReceiptRowsAndEnablesSubmitAndMailHidesThemAgain()
        Dim browser As Browser = New Browser(_site).SignIn(_site.NewCart())
        ' A fresh cart has no choice, so Submit starts out disabled.
        Assert.Matches("disabled=""disabled"" id=""btnSubmit""", browser.Html)

        ' lbtnOnline2 is not a submit or image input, so Click posts its name as __EVENTTARGET.
        browser.Click("lbtnOnline2")

        Assert.Matches("id=""tdOnline"" class=""logobgsel""", browser.Html)
        Assert.Matches("name=""hdOptIn"" value=""1""", browser.Html)
        Assert.DoesNotMatch("id=""trReceipt1"" style=""display:\s*none", browser.Html)
        Assert.Matches("<input type=""submit"" name=""btnSubmit"" value=""Submit"" id=""btnSubmit"" class=""michbtnbg roundedCorners""", browser.Html)

        browser.Click("lbtnMail")

        Assert.Matches("id=""tdMail"" class=""logobgsel""", browser.Html)
        Assert.Matches("id=""tdOnline"" class=""logobg""", browser.Html)
        Assert.Matches("id=""trReceipt1"" style=""display:\s*none", browser.Html)
    End Sub

End Class
