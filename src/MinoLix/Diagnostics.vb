Namespace MinoLix.Web

    ''' <summary>Error e-mails and trace entries of the current request.</summary>
    Public Class Diagnostics

        ''' <summary>The one instance of the current request.</summary>
        Public Shared ReadOnly Property CurrentContext As Diagnostics
            Get
                If HttpContext.Current.Items("Diagnostics") Is Nothing Then
                    HttpContext.Current.Items("Diagnostics") = New Diagnostics()
                End If
                Return CType(HttpContext.Current.Items("Diagnostics"), Diagnostics)
            End Get
        End Property

        ''' <summary>The page that the error e-mail names.</summary>
        Public Property PageName As String

        ''' <summary>
        ''' Mails the exception to the ErrorEmailAddress setting. Mono's SmtpClient ignores
        ''' system.net/mailSettings, so the section's delivery method, pickup directory (made
        ''' absolute from the site's root) and sender are applied here.
        ''' </summary>
        Public Sub SendErrorEmail(ex As Exception)
            Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), SmtpSection)
            Dim client As New SmtpClient()
            client.DeliveryMethod = smtp.DeliveryMethod
            client.PickupDirectoryLocation = IO.Path.Combine(HttpRuntime.AppDomainAppPath, smtp.SpecifiedPickupDirectory.PickupDirectoryLocation)
            Using message As New MailMessage(smtp.From, ConfigurationManager.AppSettings("ErrorEmailAddress"))
                message.Subject = "Error on " & Me.PageName
                message.Body = ex.ToString()
                client.Send(message)
            End Using
        End Sub

        ''' <summary>Writes one entry to the ASP.NET trace of the current request.</summary>
        Public Sub AddTraceInfo(category As String, method As String, message As String)
            HttpContext.Current.Trace.Write(category, method & " " & message)
        End Sub

    End Class

End Namespace
