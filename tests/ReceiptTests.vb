Imports System.IO
Imports System.Text
Imports Xunit

<Collection("Site")>
Public Class ReceiptTests

    Private ReadOnly _site As SiteFixture
    Private ReadOnly _pdf As Byte() = Encoding.ASCII.GetBytes("%PDF-1.4 receipt")
    Private ReadOnly _jpg As Byte() = {&HFF, &HD8, &HFF, &HE0, 1, 2, 3}

    Public Sub New(ByVal site As SiteFixture)
        _site = site
    End Sub

    ''' <summary>
    ''' Uploads for cart N land in App_Data/Uploads/Obsalia/userN/N under the site copy, so cart 5
    ''' gives user5/5, matching the user that NewCart made.
    ''' </summary>
    Private Function Folder(ByVal cart As Integer) As String
        Return Path.Combine(_site.Root, "App_Data", "Uploads", "Obsalia", "user" & cart, cart.ToString())
    End Function

    Private Function UploadPdfAndJpg(ByVal cart As Integer) As Browser
        ' Chooses Online, then uploads into boxes 1 and 3 and leaves box 2 empty.
        Return New Browser(_site).SignIn(cart).Click("lbtnOnline").Click("btnUpload", ("flReceipt1", "receipt.pdf", _pdf), ("flReceipt3", "photo.JPG", _jpg))
    End Function

    <Fact>
    Public Sub UploadStoresTheReceiptsAndShowsTheirLinks()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("lbtnOnline")
        Dim pageBeforeUpload As String = browser.Html

        browser.Click("btnUpload", ("flReceipt1", "receipt.pdf", _pdf), ("flReceipt3", "photo.JPG", _jpg))

        ' Each file is renamed Document N after its box but keeps its sent extension and that
        ' extension's case, so photo.JPG becomes Document 3.JPG.
        Assert.Equal(_pdf, File.ReadAllBytes(Path.Combine(Folder(cart), "Document 1.pdf")))
        Assert.Equal(_jpg, File.ReadAllBytes(Path.Combine(Folder(cart), "Document 3.JPG")))
        Assert.Contains("id=""lbtnReceipt1""", browser.Html)
        Assert.Contains("name=""ibtnDeleteReceipt3""", browser.Html)
        Assert.DoesNotContain("name=""flReceipt1""", browser.Html)
        Assert.Contains("name=""flReceipt2""", browser.Html)
        Assert.DoesNotContain("id=""lbtnReceipt2""", browser.Html)

        ' The same page in a second tab, opened before the upload, still has the first box.
        browser.Html = pageBeforeUpload
        ' The stale page posts to box 1 again; the new file replaces Document 1.pdf rather than
        ' adding a third file.
        browser.Click("btnUpload", ("flReceipt1", "again.jpg", _jpg))

        Assert.Equal({"Document 1.jpg", "Document 3.JPG"}, Directory.GetFiles(Folder(cart)).Select(AddressOf Path.GetFileName).Order())
    End Sub

    <Fact>
    Public Sub UploadRefusesAnotherExtensionAndTooLargeAFile()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = New Browser(_site).SignIn(cart).Click("lbtnOnline")

        browser.Click("btnUpload", ("flReceipt1", "setup.exe", _pdf))
        Assert.Contains("was not uploaded because it does not have a .doc, docx, .jpg, .pdf", browser.Html)

        ' The array is 2,100,000 bytes, which is over 2 MB whether a megabyte means 1,000,000 or
        ' 1,048,576 bytes.
        browser.Click("btnUpload", ("flReceipt2", "large.pdf", New Byte(2099999) {}))
        Assert.Contains("was not uploaded because it exceeds the 2 MB size limit.", browser.Html)

        ' Neither refused file may create the cart's folder.
        Assert.False(Directory.Exists(Folder(cart)))
    End Sub

    <Fact>
    Public Sub ViewSendsTheReceiptThroughTheExporter()
        ' Viewing a receipt only emits script that opens the exporter; the exporter then serves
        ' whatever path the page put in the session, here the JPG.
        Dim browser As Browser = UploadPdfAndJpg(_site.NewCart()).Click("lbtnReceipt3")

        Assert.Contains("window.open('/exporter.ashx', '', '');", browser.Html)
        Assert.Equal(_jpg, browser.Open("/exporter.ashx").Response.Content.ReadAsByteArrayAsync().Result)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheReceiptAndShowsItsFileBoxAgain()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = UploadPdfAndJpg(cart).Click("ibtnDeleteReceipt1")

        ' Only box 1's file is removed; Document 3.JPG stays.
        Assert.Equal({"Document 3.JPG"}, Directory.GetFiles(Folder(cart)).Select(AddressOf Path.GetFileName))
        Assert.Contains("name=""flReceipt1""", browser.Html)
        Assert.DoesNotContain("id=""lbtnReceipt1""", browser.Html)
    End Sub

    <Fact>
    Public Sub SubmitOnlineSavesTheUploadedReceiptsPaths()
        Dim cart As Integer = _site.NewCart()
        Dim browser As Browser = UploadPdfAndJpg(cart).Click("btnSubmit")

        Dim folder As String = $"App_Data/Uploads/Obsalia/user{cart}/{cart}/"
        Assert.Equal("/terms.aspx", browser.Location)
        ' The row holds method 1 for Online, UserID U-N, creator userN, then the three document
        ' paths relative to the site root, with document 2 empty.
        Assert.Equal($"1|U-{cart}|user{cart}|{folder}Document 1.pdf||{folder}Document 3.JPG", _site.SavedStep3(cart))
    End Sub

End Class
