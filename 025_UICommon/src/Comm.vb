Imports System.Collections
Imports System.Windows.Input
Imports Ixtelix.UserManagement.Api

''' <summary>
''' Befehle der gemeinsamen Auswahllisten.
''' </summary>
Public Class Comm

    ''' <summary>
    ''' CommandParameter DOCUMENTPARAMETERS: die Belegparameter (DocParams des InvoiceManagers).
    ''' </summary>
    Public Shared ReadOnly Property ListCommand As ICommand = New ItemListCommand(AddressOf GetList)

    Private Shared Function GetList(owner As Object, listType As String) As IEnumerable
        If listType = "DOCUMENTPARAMETERS" Then Return ItemListCommand.FindList(owner, "InvoiceManager", "DocParams")
        Return Nothing
    End Function

End Class
