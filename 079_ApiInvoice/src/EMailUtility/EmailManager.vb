Imports System.IO
Imports System.Net
Imports System.Net.Mail
Imports System.Text
Imports Ixtelix.Windows.Tools

Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' Sends mail over SMTP (invoice runs) and opens a new mail in the user's mail program
    ''' (addresses, invoices).
    ''' </summary>
    Public Class EmailManager

        Public Shared ReadOnly Property Instance As New EmailManager

        ''' <summary>The error of the last SMTPSend that failed; empty after one that succeeded.</summary>
        Public ReadOnly Property ErrorMsg As String = ""

        ''' <summary>
        ''' Sends the message through the settings' server, from the settings' sender address
        ''' unless the message has one. False with ErrorMsg set when it can't be sent.
        ''' </summary>
        Public Function SMTPSend(message As MailMessage, settings As SMTPSettings) As Boolean
            Try
                If message.From Is Nothing Then message.From = New MailAddress(settings.SenderAddress)
                Using client As New SmtpClient(settings.Host, settings.Port)
                    client.EnableSsl = settings.EnableSsl
                    If Not String.IsNullOrEmpty(settings.Login) Then
                        client.Credentials = New NetworkCredential(settings.Login, settings.Password)
                    End If
                    client.Send(message)
                End Using
                _ErrorMsg = ""
                Return True
            Catch ex As Exception
                _ErrorMsg = If(ex.InnerException Is Nothing, ex.Message, $"{ex.Message} {ex.InnerException.Message}")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes an unsent mail (.eml with "X-Unsent: 1", so the mail program opens it as a new
        ''' mail to edit and send) with the given recipients, subject, text (RTF or plain) and
        ''' optional attachment file, and opens it with the program registered for .eml files.
        ''' </summary>
        Public Shared Sub CreateNewMail(toAddress As String, ccAddress As String, subject As String, text As String, attachmentPath As String)
            Dim boundary As String = "----=_Part_" & Guid.NewGuid().ToString("N")
            Dim mail As New StringBuilder()
            mail.AppendLine("X-Unsent: 1")
            mail.AppendLine("To: " & toAddress)
            If Not String.IsNullOrWhiteSpace(ccAddress) Then mail.AppendLine("Cc: " & ccAddress)
            mail.AppendLine("Subject: " & EncodeHeader(subject))
            mail.AppendLine("MIME-Version: 1.0")
            mail.AppendLine($"Content-Type: multipart/mixed; boundary=""{boundary}""")
            mail.AppendLine()
            mail.AppendLine("--" & boundary)
            mail.AppendLine("Content-Type: text/html; charset=utf-8")
            mail.AppendLine("Content-Transfer-Encoding: base64")
            mail.AppendLine()
            mail.AppendLine(Convert.ToBase64String(Encoding.UTF8.GetBytes(RtfToHtml(text)), Base64FormattingOptions.InsertLineBreaks))
            If Not String.IsNullOrWhiteSpace(attachmentPath) AndAlso File.Exists(attachmentPath) Then
                Dim fileName As String = EncodeHeader(Path.GetFileName(attachmentPath))
                mail.AppendLine("--" & boundary)
                mail.AppendLine($"Content-Type: application/octet-stream; name=""{fileName}""")
                mail.AppendLine("Content-Transfer-Encoding: base64")
                mail.AppendLine($"Content-Disposition: attachment; filename=""{fileName}""")
                mail.AppendLine()
                mail.AppendLine(Convert.ToBase64String(File.ReadAllBytes(attachmentPath), Base64FormattingOptions.InsertLineBreaks))
            End If
            mail.AppendLine("--" & boundary & "--")
            Dim emlPath As String = Path.Combine(Path.GetTempPath(), $"NewMail_{Guid.NewGuid():N}.eml")
            File.WriteAllText(emlPath, mail.ToString(), Encoding.ASCII)
            Process.Start(New ProcessStartInfo(emlPath) With {.UseShellExecute = True})
        End Sub

        Private Shared Function EncodeHeader(value As String) As String
            If String.IsNullOrEmpty(value) Then Return ""
            Return "=?utf-8?B?" & Convert.ToBase64String(Encoding.UTF8.GetBytes(value)) & "?="
        End Function

        ''' <summary>
        ''' The text of an RTF document (or plain text) as an HTML body: paragraphs and line
        ''' breaks become &lt;br /&gt;, special characters are encoded; formatting is dropped.
        ''' </summary>
        Public Shared Function RtfToHtml(rtf As String) As String
            Dim plain As String = If(rtf, "").RtfToPlainText()
            Dim lines = plain.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
            Return "<html><body>" & String.Join("<br />", lines.Select(Function(l) WebUtility.HtmlEncode(l))) & "</body></html>"
        End Function

    End Class

End Namespace
