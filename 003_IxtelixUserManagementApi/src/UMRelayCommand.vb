Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' RelayCommand, der die Befehlsrechte des angemeldeten Benutzers beachtet: Ein Befehl ist in
''' tblUMCommands unter seinem Namen (cmdName, der Name der Command-Eigenschaft) und dem Namen des
''' View-Models (ViewModelName) erfasst; tblUMGroupsToCommands sagt, ob die Gruppe des Benutzers
''' ihn ausführen darf (Access). Ohne angemeldeten Benutzer, für nicht erfasste Befehle und ohne
''' Zeile für die Gruppe gilt keine Einschränkung.
''' </summary>
Public Class UMRelayCommand
    Inherits RelayCommand

    Private ReadOnly _ownerName As String
    Private ReadOnly _commandName As String

    Public Sub New(ownerName As String, execute As Action, canExecute As Func(Of Boolean), commandName As String)
        MyBase.New(execute, canExecute)
        _ownerName = ownerName
        _commandName = commandName
    End Sub

    Public Sub New(ownerName As String, execute As Action, commandName As String)
        Me.New(ownerName, execute, Nothing, commandName)
    End Sub

    Public Overrides Function CanExecute(parameter As Object) As Boolean
        Return HasCommandRight(_ownerName, _commandName) AndAlso MyBase.CanExecute(parameter)
    End Function

    ''' <summary>
    ''' True, wenn die Gruppe des angemeldeten Benutzers den Befehl ausführen darf.
    ''' </summary>
    Friend Shared Function HasCommandRight(ownerName As String, commandName As String) As Boolean
        Dim manager As UserMngmtManager = UserMngmtManager.Instance
        If manager Is Nothing OrElse manager.LoggedUser Is Nothing Then Return True
        Dim command As UMCommand = manager.UMCommands.FirstOrDefault(Function(cmd) cmd.cmdName = commandName AndAlso cmd.ViewModelName = ownerName)
        If command Is Nothing Then Return True
        Dim groupKey As Guid = manager.LoggedUser.GroupKey
        Dim right As UMGroupsToCommand = manager.UMGroupsToCommands.FirstOrDefault(Function(grpToCmd) grpToCmd.CommandKey = command.Key AndAlso grpToCmd.GroupKey = groupKey)
        Return right Is Nothing OrElse right.Access
    End Function

End Class

''' <summary>
''' UMRelayCommand mit Parameter.
''' </summary>
Public Class UMRelayCommand(Of T)
    Inherits RelayCommand(Of T)

    Private ReadOnly _ownerName As String
    Private ReadOnly _commandName As String

    Public Sub New(ownerName As String, execute As Action(Of T), canExecute As Func(Of T, Boolean), commandName As String)
        MyBase.New(execute, canExecute)
        _ownerName = ownerName
        _commandName = commandName
    End Sub

    Public Overrides Function CanExecute(parameter As Object) As Boolean
        Return UMRelayCommand.HasCommandRight(_ownerName, _commandName) AndAlso MyBase.CanExecute(parameter)
    End Function

End Class
