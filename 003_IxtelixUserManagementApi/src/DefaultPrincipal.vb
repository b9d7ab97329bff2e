Imports System.Collections
Imports System.Drawing.Printing
Imports System.Windows.Input

''' <summary>
''' Vorgaben für die Masken des angemeldeten Benutzers: ob ein Stil gesetzt ist (dann blenden die
''' Einstellungen den Abschnitt der Geräte aus) und die Befehle, die den Auswahllisten ihre
''' Einträge geben.
''' </summary>
Public Class DefaultPrincipal

    Public Shared Property IsStyleSet As Boolean

    ''' <summary>
    ''' CommandParameter CASHDESKDEVICE: die Kassengeräte (CashDevices des CashDeskManagers).
    ''' </summary>
    Public Shared ReadOnly Property SelectUserListCommand As ICommand = New ItemListCommand(AddressOf GetUserList)

    ''' <summary>
    ''' CommandParameter DOCUMENT: die Drucker dieses Rechners als Ausgabekanäle.
    ''' </summary>
    Public Shared ReadOnly Property SelectUserOutputChannelListCommand As ICommand = New ItemListCommand(AddressOf GetOutputChannels)

    Private Shared Function GetUserList(owner As Object, listType As String) As IEnumerable
        If listType = "CASHDESKDEVICE" Then Return ItemListCommand.FindList(owner, "CashDeskManager", "CashDevices")
        Return Nothing
    End Function

    Private Shared Function GetOutputChannels(owner As Object, channelType As String) As IEnumerable
        Dim channels As New List(Of OutputChannel)
        For Each printerName As String In PrinterSettings.InstalledPrinters
            channels.Add(New OutputChannel(printerName))
        Next
        Return channels
    End Function

End Class

''' <summary>
''' Ein Ausgabekanal (Drucker) mit seinem Namen.
''' </summary>
Public Class OutputChannel

    Public Sub New(name As String)
        Me.Name = name
    End Sub

    Public ReadOnly Property Name As String

End Class
