Imports System.IO
Imports System.Web.SessionState

''' <summary>Sends the file whose path the page put into the session as "filepath".</summary>
Public Class Exporter
    Implements IHttpHandler, IReadOnlySessionState

    ''' <summary>
    ''' True lets ASP.NET reuse one instance across requests, which holds because the handler keeps
    ''' no fields.
    ''' </summary>
    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        ' The path comes only from the session, which is read-only here; the content type follows
        ' its extension, so photo.JPG is sent as image/jpeg.
        Dim filePath As String = context.Session("filepath")
        context.Response.ContentType = MimeMapping.GetMimeMapping(filePath)
        context.Response.AddHeader("Content-Disposition", "inline; filename=""" & Path.GetFileName(filePath) & """")
        context.Response.WriteFile(filePath)
    End Sub

End Class
