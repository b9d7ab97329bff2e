Imports System.Net
Imports System.Net.Mail
Imports Ixtelix.Windows.Tools

Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' Sends mails over SMTP (invoice e-mailing of the invoice runs).
    ''' </summary>
    Partial Public Class EmailManager

        Private Shared ReadOnly _instance As New EmailManager

        Public Shared ReadOnly Property Instance As EmailManager
            Get
                Return _instance
            End Get
        End Property

        ''' <summary>The error of the last SMTPSend that failed, else empty.</summary>
        Public Property ErrorMsg As String = ""

        ''' <summary>
        ''' Sends the message from the settings' sender address through its server. False, with
        ''' ErrorMsg set, when the server refuses it or can not be reached.
        ''' </summary>
        Public Function SMTPSend(message As MailMessage, settings As SMTPSettings) As Boolean
            ErrorMsg = ""
            Try
                message.From = New MailAddress(settings.SenderAddress)
                Using client As New SmtpClient(settings.Host, settings.Port)
                    client.EnableSsl = settings.EnableSsl
                    If Not String.IsNullOrWhiteSpace(settings.Login) Then
                        client.Credentials = New NetworkCredential(settings.Login, settings.Password)
                    End If
                    client.Send(message)
                End Using
                Return True
            Catch ex As Exception
                ErrorMsg = ex.Message & If(ex.InnerException Is Nothing, "", vbCrLf & ex.InnerException.Message)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The text as HTML for a mail body: an RTF document gives its plain text, which is
        ''' HTML-encoded with line breaks kept.
        ''' </summary>
        Public Shared Function RtfToHtml(text As String) As String
            If text Is Nothing Then Return ""
            Dim rtfStart As Integer = text.IndexOf("{\rtf", StringComparison.Ordinal)
            If rtfStart >= 0 Then
                Dim rtfEnd As Integer = text.LastIndexOf("}"c)
                text = text.Substring(0, rtfStart) &
                       text.Substring(rtfStart, rtfEnd - rtfStart + 1).RtfToPlainText() &
                       text.Substring(rtfEnd + 1)
            End If
            Return "<html><body>" & WebUtility.HtmlEncode(text).Replace(vbCrLf, "<br/>").Replace(vbLf, "<br/>") & "</body></html>"
        End Function

    End Class

End Namespace
