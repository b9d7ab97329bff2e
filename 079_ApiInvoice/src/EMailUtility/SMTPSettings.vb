Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' The SMTP server and sender that EmailManager.SMTPSend sends through (from the e-mail sender
    ''' settings of the system parameters).
    ''' </summary>
    Public Class SMTPSettings

        Public Sub New(senderAddress As String, host As String, port As Integer, login As String, password As String, enableSsl As Boolean)
            Me.SenderAddress = senderAddress
            Me.Host = host
            Me.Port = port
            Me.Login = login
            Me.Password = password
            Me.EnableSsl = enableSsl
        End Sub

        Public Property SenderAddress As String
        Public Property Host As String
        Public Property Port As Integer
        Public Property Login As String
        Public Property Password As String
        Public Property EnableSsl As Boolean

    End Class

End Namespace
