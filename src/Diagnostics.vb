Imports System.Configuration
Imports System.IO
Imports System.Net.Configuration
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

    ''' <summary>Mails the exception to the sender of web.config's mail settings, delivered as they say
    ''' (Mono's SmtpClient does not read them itself; a pickup folder is taken from the web root).</summary>
    Public Sub SendErrorEmail(ByVal ex As Exception)
        Dim settings As SmtpSection = ConfigurationManager.GetSection("system.net/mailSettings/smtp")
        Dim smtp As New SmtpClient(settings.Network.Host, settings.Network.Port)
        smtp.DeliveryMethod = settings.DeliveryMethod
        If settings.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
            smtp.PickupDirectoryLocation = Path.Combine(HttpRuntime.AppDomainAppPath, settings.SpecifiedPickupDirectory.PickupDirectoryLocation)
        End If

        Dim subject As String = _context.Server.UrlDecode(ConfigurationManager.AppSettings("WebSiteName")) & "Error: " & ex.Message
        Dim body As String = _context.Request.Url.ToString() & vbCrLf & _context.User.Identity.Name & vbCrLf & ex.ToString()
        Using message As New MailMessage(settings.From, settings.From, subject, body)
            smtp.Send(message)
        End Using
    End Sub

End Class
