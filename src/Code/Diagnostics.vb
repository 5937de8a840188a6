Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Web

Namespace MinoLix.Web.Diagnostics

    ''' <summary>
    ''' Diagnostics of the current request: trace entries and error mail.
    ''' </summary>
    Public Class CurrentContext

        Public Shared Sub AddTraceInfo(ByVal source As String, ByVal method As String, ByVal context As String)
            HttpContext.Current.Trace.Write(source, method + ": " + context)
        End Sub

        ''' <summary>
        ''' Mails the exception from and to the addresses in appSettings, delivered as
        ''' system.net/mailSettings says.
        ''' </summary>
        Public Shared Sub SendErrorEmail(ByVal ex As Exception)
            Dim settings = ConfigurationManager.AppSettings
            Using message As New MailMessage(settings("ErrorEmailFrom"), settings("ErrorEmailTo"), "Error: " + ex.Message, ex.ToString())
                ' Mono's SmtpClient reads only the network part of mailSettings, so the delivery
                ' method and pickup folder are handed on here.
                Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
                Dim client As New SmtpClient()
                client.DeliveryMethod = smtp.DeliveryMethod
                client.PickupDirectoryLocation = smtp.SpecifiedPickupDirectory.PickupDirectoryLocation
                client.Send(message)
            End Using
        End Sub

    End Class

End Namespace
