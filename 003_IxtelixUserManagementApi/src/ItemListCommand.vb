Imports System.Collections
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools

''' <summary>
''' Befehl eines ItemSelectControl (Command, CommandParameter), der vor dem Öffnen der Liste läuft:
''' jedes ItemSelectControl der offenen Fenster, das ihn mit diesem CommandParameter führt, erhält
''' die Liste, die getList zum DataContext des Controls und zum Parameter liefert.
''' </summary>
Public Class ItemListCommand
    Implements ICommand

    Private ReadOnly _getList As Func(Of Object, String, IEnumerable)

    Public Sub New(getList As Func(Of Object, String, IEnumerable))
        _getList = getList
    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        If System.Windows.Application.Current Is Nothing Then Return
        For Each win As Window In System.Windows.Application.Current.Windows
            For Each ctrl As ItemSelectControl In UIHelper.FindVisualChildren(Of ItemSelectControl)(win)
                If ctrl.Command IsNot Me OrElse Not Object.Equals(ctrl.CommandParameter, parameter) Then Continue For
                Dim list As IEnumerable = _getList(ctrl.DataContext, CStr(parameter))
                If list IsNot Nothing Then ctrl.ItemsSource = list
            Next
        Next
    End Sub

    ''' <summary>
    ''' Die Liste listName des Objekts (eines View-Models) oder seines Managers managerName; gesucht
    ''' beim Objekt, bei seiner App/Application und bei der Application seines Managers.
    ''' </summary>
    Public Shared Function FindList(owner As Object, managerName As String, listName As String) As IEnumerable
        Dim manager As Object = GetValue(owner, "Manager")
        For Each candidate As Object In {owner, GetValue(owner, "App"), GetValue(owner, "Application"), manager, GetValue(manager, "Application")}
            Dim list As IEnumerable = TryCast(GetValue(candidate, listName), IEnumerable)
            If list Is Nothing Then list = TryCast(GetValue(GetValue(candidate, managerName), listName), IEnumerable)
            If list IsNot Nothing AndAlso TypeOf list IsNot String Then Return list
        Next
        Return Nothing
    End Function

    Private Shared Function GetValue(item As Object, name As String) As Object
        If item Is Nothing Then Return Nothing
        Dim prop = item.GetType().GetProperty(name, Type.EmptyTypes)
        Return If(prop Is Nothing, Nothing, prop.GetValue(item))
    End Function

End Class
