Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>The site started by ./start on a copy of src/ with a fresh database, on a free loopback port.</summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture runs the site from its own temp copy, so tests never write into src; Dispose
    ''' deletes the copy.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "rebate-site-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Address As String
    Private ReadOnly _server As Process
    ''' <summary>
    ''' Interlocked.Increment makes NewCart hand out 1, 2, 3 and so on, unique even across threads.
    ''' </summary>
    Private _lastCart As Integer

    Public Sub New()
        Dim repo As String = AppContext.BaseDirectory
        ' Walks up from the test binaries until it reaches the folder that holds the start script.
        Do Until File.Exists(Path.Combine(repo, "start"))
            repo = Path.GetDirectoryName(repo)
        Loop
        Run("cp", "-r", Path.Combine(repo, "src"), Root)
        ' Developer data copied along with src is removed, so each run starts without a build,
        ' database, uploads or mail.
        For Each devData As String In {"obj", "App_Data/rebate.db", "App_Data/Uploads", "App_Data/Mail"}
            Run("rm", "-rf", Path.Combine(Root, devData))
        Next

        ' Binding port 0 makes the OS pick a free loopback port, which is released just before
        ' start binds it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Address = "http://127.0.0.1:" & port
        _server = Process.Start(New ProcessStartInfo("bash", {Path.Combine(repo, "start"), port.ToString(), Root}) With {.RedirectStandardOutput = True})

        Using client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            ' Polls up to 120 times, a second apart, until step 3 answers 302; refused connections
            ' surface as AggregateException from .Result and are ignored. If the site never comes
            ' up, the loop simply ends.
            For attempt As Integer = 1 To 120
                Try
                    If client.GetAsync(Address & "/step3.aspx").Result.StatusCode = HttpStatusCode.Found Then Exit For
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(1000)
            Next
        End Using
        ' Promotion 1 is the one every NewCart cart belongs to.
        Sql("INSERT INTO Promotions VALUES (1, 'Four tires, one rebate.')")
    End Sub

    Public Shared Function Run(ByVal program As String, ParamArray args() As String) As String
        Using child As Process = Process.Start(New ProcessStartInfo(program, args) With {.RedirectStandardOutput = True})
            Dim output As String = child.StandardOutput.ReadToEnd()
            child.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    ''' <summary>
    ''' Runs the statement with the sqlite3 command-line tool, which prints a row's columns joined
    ''' by "|"; SavedStep3 relies on that format.
    ''' </summary>
    Public Function Sql(ByVal statement As String) As String
        Return Run("sqlite3", Path.Combine(Root, "App_Data", "rebate.db"), statement)
    End Function

    ''' <summary>The cart's saved step-3 values: submit method (or "none"), user, creator and documents 1-3, joined by "|".</summary>
    Public Function SavedStep3(ByVal cart As Integer) As String
        ' IFNULL shows a missing choice as "none", while other NULL columns print as empty, so a
        ' fresh cart gives "none|||||".
        Return Sql($"SELECT IFNULL(SubmitMethodID, 'none'), UserID, CreateUser, UploadDocument1, UploadDocument2, UploadDocument3 FROM Carts WHERE CartID = {cart}")
    End Function

    ''' <summary>A new user "userN" with cart N of promotion 1, the cart's saved choice given or none.</summary>
    Public Function NewCart(Optional ByVal submitMethodID As String = "NULL") As Integer
        ' Cart, user and UserID share one number: the third call makes cart 3 for user3 with
        ' UserID U-3. submitMethodID is spliced in as SQL text, so the default "NULL" leaves the
        ' cart with no choice.
        Dim cart As Integer = Threading.Interlocked.Increment(_lastCart)
        Sql($"INSERT INTO Users VALUES ({cart}, 'U-{cart}', 'user{cart}', 'Committed'); INSERT INTO Carts (CartID, PromotionID, SubmitMethodID) VALUES ({cart}, 1, {submitMethodID})")
        Return cart
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) also stops the processes that the start script launched, before the copy is
        ' deleted.
        _server.Kill(True)
        _server.WaitForExit()
        Directory.Delete(Root, True)
    End Sub

End Class

''' <summary>
''' All classes in collection "Site" share one SiteFixture, which starts before the first of them
''' and is disposed after the last; xUnit runs them one at a time.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>A browser's side of the site: a cookie jar, the last page, and postbacks of its form.</summary>
Public Class Browser

    Private ReadOnly _client As HttpClient
    Public Response As HttpResponseMessage
    Public Html As String

    Public Sub New(ByVal site As SiteFixture)
        ' Redirects are not followed, so tests can read each 302's Location; the handler's cookies
        ' keep the sign-in across requests.
        _client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri(site.Address)}
    End Sub

    Public ReadOnly Property Location() As String
        Get
            ' Returns Nothing when the last response has no Location header.
            Return Response.Headers.Location?.ToString()
        End Get
    End Property

    Public Function Open(ByVal url As String) As Browser
        Return Send(_client.GetAsync(url))
    End Function

    ''' <summary>Signs in through the stand-in at ~/Obsalia/Login.aspx as userN with cart N, and opens step 3.</summary>
    Public Function SignIn(ByVal cart As Integer, Optional ByVal step3 As String = "/step3.aspx") As Browser
        Open($"/Obsalia/Login.aspx?user=user{cart}&cart={cart}&promotion=1")
        Return Open(step3)
    End Function

    ''' <summary>Posts the page's form back as a click on the control with that name, with files in the given file boxes.</summary>
    Public Function Click(ByVal control As String, ParamArray files() As (Box As String, Name As String, Bytes As Byte())) As Browser
        Dim form As New MultipartFormDataContent()
        ' Every hidden field, view state included, is posted back HTML-decoded; __EVENTTARGET is
        ' skipped because it is set below only for a link-style control.
        For Each field As Match In Regex.Matches(Html, "<input type=""hidden""[^>]*?name=""([^""]+)""[^>]*?value=""([^""]*)""")
            If field.Groups(1).Value <> "__EVENTTARGET" Then form.Add(New StringContent(WebUtility.HtmlDecode(field.Groups(2).Value)), field.Groups(1).Value)
        Next
        ' A named submit posts its value, an image posts click coordinates, and anything else is
        ' treated as a postback link named in __EVENTTARGET.
        Dim button As Match = Regex.Match(Html, "<input type=""(submit|image)"" name=""" & control & """( value=""([^""]*)"")?")
        If Not button.Success Then
            form.Add(New StringContent(control), "__EVENTTARGET")
        ElseIf button.Groups(1).Value = "submit" Then
            form.Add(New StringContent(button.Groups(3).Value), control)
        Else
            form.Add(New StringContent("1"), control & ".x")
            form.Add(New StringContent("1"), control & ".y")
        End If
        For Each file In files
            form.Add(New ByteArrayContent(file.Bytes), file.Box, file.Name)
        Next
        ' Posts to the URL of the last request, as the page's own form would.
        Return Send(_client.PostAsync(Response.RequestMessage.RequestUri, form))
    End Function

    Private Function Send(ByVal request As Task(Of HttpResponseMessage)) As Browser
        Response = request.Result
        Html = Response.Content.ReadAsStringAsync().Result
        Return Me
    End Function

End Class
