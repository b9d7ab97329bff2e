Imports System.Windows.Input

Public Class RelayCommand
    Implements ICommand

    ''' <summary>
    ''' Handlers are passed on to CommandManager.RequerySuggested rather than stored here, so WPF
    ''' decides when bound controls recheck CanExecute.
    ''' </summary>
    Public Custom Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
        AddHandler(ByVal value As EventHandler)
            ' Without a check, CanExecute always returns True, so there is nothing to recheck and
            ' no handler is attached. _canExecute is ReadOnly, so removal sees the same condition
            ' as adding did.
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
            ' Handlers are not called directly; this asks WPF to requery every command, and
            ' subscribers hear about it through RequerySuggested.
            CommandManager.InvalidateRequerySuggested()
        End RaiseEvent
    End Event

    Public Sub New(ByVal execute As Action)
        Me.New(execute, Nothing)
    End Sub

    ''' <summary>
    ''' RelayCommand constructor.
    ''' </summary>
    ''' <param name="execute">A delegate that will be called whenever ICommand.Execute() is called.</param>
    ''' <param name="canExecute">A delegate that will be called whenever ICommand.CanExecute() is called.</param>
    Public Sub New(ByVal execute As Action, canExecute As Func(Of Boolean))
        If execute Is Nothing Then Throw New ArgumentNullException("execute")
        _execute = execute
        _canExecute = canExecute
    End Sub

    ''' <summary>
    ''' Checks whether the command can execute at this moment in time.
    ''' </summary>
    ''' <returns>True the command can execute at this moment in time, False otherwise.</returns>
    Public Overridable Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
        ' The parameter is ignored; only the argument-free check decides.
        Return If(_canExecute Is Nothing, True, _canExecute.Invoke())
    End Function

    ''' <summary>
    ''' Executes the command.
    ''' </summary>
    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
        _execute.Invoke()
    End Sub

    ''' <summary>
    ''' Raises the CanExecuteChanged event.
    ''' </summary>
    Public Sub OnCanExecuteChanged()
        RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
    End Sub

    Private ReadOnly _execute As Action
    Private ReadOnly _canExecute As Func(Of Boolean)
End Class
