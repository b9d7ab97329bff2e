Namespace Global.Ixtelix.EMailUtility

    ''' <summary>
    ''' Sender and server of outgoing mail (from the system parameters, see 048 InitSenderParams).
    ''' </summary>
    Public Class SMTPSettings

        ''' <summary>
        ''' SMTPSend reads these values on every call, so a property changed after construction
        ''' takes effect on the next send.
        ''' </summary>
        Public Sub New(senderAddress As String, host As String, port As Integer, login As String, password As String, enableSsl As Boolean)
            Me.SenderAddress = senderAddress
            Me.Host = host
            Me.Port = port
            Me.Login = login
            Me.Password = password
            Me.EnableSsl = enableSsl
        End Sub

        ''' <summary>
        ''' SMTPSend uses this as the From address only for a message that has none.
        ''' </summary>
        Public Property SenderAddress As String
        Public Property Host As String
        Public Property Port As Integer
        ''' <summary>
        ''' When Login is null or empty, SMTPSend sets no credentials and Password is not used.
        ''' </summary>
        Public Property Login As String
        Public Property Password As String
        Public Property EnableSsl As Boolean

    End Class

End Namespace
