Imports System.Configuration
Imports System.Net.Mail

''' <summary>Tracing and error mail for the current request.</summary>
Public Class Diagnostics

    Private ReadOnly _context As HttpContext

    Private Sub New(ByVal context As HttpContext)
        _context = context
    End Sub

    Public Shared ReadOnly Property CurrentContext() As Diagnostics
        Get
            Return New Diagnostics(HttpContext.Current)
        End Get
    End Property

    Public Sub AddTraceInfo(ByVal typeName As String, ByVal method As String, ByVal info As String)
        _context.Trace.Write(typeName, method & " " & info)
    End Sub

    ''' <summary>Mails the exception through the mail settings of web.config.</summary>
    Public Sub SendErrorEmail(ByVal ex As Exception)
        Dim smtp As New SmtpClient()
        Dim subject As String = ConfigurationManager.AppSettings("WebSiteName") & " error: " & ex.Message
        Dim body As String = _context.Request.Url.ToString() & vbCrLf & _context.User.Identity.Name & vbCrLf & ex.ToString()
        Using message As New MailMessage(ConfigurationManager.AppSettings("ErrorEmail"), ConfigurationManager.AppSettings("ErrorEmail"), subject, body)
            smtp.Send(message)
        End Using
    End Sub

End Class
