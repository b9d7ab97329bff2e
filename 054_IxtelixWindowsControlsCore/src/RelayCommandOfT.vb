Imports System.Windows.Input

Public Class RelayCommand(Of T)
    Implements ICommand

    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            ' No check means CanExecute is always True, so no handler is attached; ReadOnly
            ' _canExecute keeps add and remove consistent.
            If (_canExecute IsNot Nothing) Then
                AddHandler CommandManager.RequerySuggested, value
            End If
        End AddHandler

        RemoveHandler(ByVal value As EventHandler)
            If (_canExecute IsNot Nothing) Then
                RemoveHandler CommandManager.RequerySuggested, value
            End If
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As EventArgs)
            ' Asks WPF to requery all commands; handlers are not invoked directly.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event

    Public Sub New(ByVal execute As Action(Of T))
        Me.New(execute, Nothing)
    End Sub

    ''' <summary>
    ''' RelayCommand constructor.
    ''' </summary>
    ''' <param name="execute">A delegate that will be called whenever ICommand.Execute() is called.</param>
    ''' <param name="canExecute">A delegate that will be called whenever ICommand.CanExecute() is called.</param>
    Public Sub New(ByVal execute As Action(Of T), canExecute As Func(Of T, Boolean))
        If execute Is Nothing Then Throw New ArgumentNullException("execute")
        _execute = execute
        _canExecute = canExecute
    End Sub

    ''' <summary>
    ''' Checks whether the command can execute at this moment in time.
    ''' </summary>
    ''' <param name="parameter">The data to be used for the check.</param>
    ''' <returns>True the command can execute for the specific param, False otherwise.</returns>
    Public Overridable Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' CType throws InvalidCastException when the parameter is not a T. Nothing becomes Nothing
        ' for reference types and the default for value types, e.g. 0 for Integer, which bound
        ' controls without a CommandParameter will pass.
        Return If(_canExecute Is Nothing, True, _canExecute.Invoke(CType(parameter, T)))
    End Function

    ''' <summary>
    ''' Executes the command.
    ''' </summary>
    ''' <param name="parameter">The data to be used to execute the command.</param>
    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        ' Same conversion as CanExecute, so Execute receives the argument the check saw.
        _execute.Invoke(CType(parameter, T))
    End Sub

    ''' <summary>
    ''' Raises the CanExecuteChanged event.
    ''' </summary>
    Public Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub

    Private ReadOnly _execute As Action(Of T)
    Private ReadOnly _canExecute As Func(Of T, Boolean)
End Class
