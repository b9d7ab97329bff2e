' A progress window around MobileProgressCtrl that exposes two dependency properties, both
' forwarded to the control's close button. CloseBtnCommand becomes the button's Command. CanClose
' sets the button's IsEnabled and also blocks the window from closing while False. Change
' callbacks push new values into the button and raise the bubbling CanCloseChanged routed event.
' The Loaded handler copies CanClose once more, because a property left at its default never
' triggers a callback.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.UI

Public Class MobileProgressWindow
    Inherits UMWindowRights

    ''' <summary>
    ''' This is a shortcut to MobileProgressCtrl.btnClose.Command
    ''' </summary>
    Public Shared ReadOnly CloseBtnCommandProperty As DependencyProperty = DependencyProperty.Register("CloseBtnCommand", GetType(ICommand), GetType(MobileProgressWindow), New FrameworkPropertyMetadata(Nothing, AddressOf OnCloseBtnCommandChanged))

    ''' <summary>
    ''' This is a shortcut to MobileProgressCtrl.btnClose.IsEnabled
    ''' </summary>
    Public Shared ReadOnly CanCloseProperty As DependencyProperty = DependencyProperty.Register("CanClose", GetType(Boolean), GetType(MobileProgressWindow), New FrameworkPropertyMetadata(False, AddressOf OnCanCloseChanged))


    ''' <summary>
    ''' This is a shortcut to MobileProgressCtrl.btnClose.Command
    ''' </summary>
    Public Property CloseBtnCommand As ICommand
        Get
            Return CType(GetValue(CloseBtnCommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(CloseBtnCommandProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' This is a shortcut to MobileProgressCtrl.btnClose.IsEnabled
    ''' </summary>
    Public Property CanClose As Boolean
        Get
            Return CType(GetValue(CanCloseProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(CanCloseProperty, value)
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileProgressWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' To correctly save the window size/ position when closed 
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileProgressWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' The change callback fires only when the value changes, so without this copy the default
        ' False would never reach the button.
        MobileProgressCtrl.btnClose.IsEnabled = CanClose
    End Sub

    '----------------------------------------------------------------------
    Private Sub MobileProgressWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        ' This blocks every close, whether from the title bar, Alt+F4 or a Close() call, until
        ' CanClose is True. Size and position are still saved even when the close is cancelled.
        If Not CanClose Then
            e.Cancel = True
        End If
    End Sub

    '----------------------------------------------------------------------
    Private Shared Sub OnCloseBtnCommandChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' The equality check skips reassigning a command that did not actually change.
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, MobileProgressWindow).MobileProgressCtrl.btnClose.Command = CType(e.NewValue, ICommand)
        End If
    End Sub

    '----------------------------------------------------------------------
    Private Shared Sub OnCanCloseChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            ' The shared callback forwards to an overridable instance method so that derived
            ' windows can extend what happens on a change.
            CType(source, MobileProgressWindow).OnCanCloseChanged()
        End If
    End Sub

    '----------------------------------------------------------------------
    Protected Overridable Sub OnCanCloseChanged()
        MobileProgressCtrl.btnClose.IsEnabled = CanClose
        ' The event is raised after the button is updated, so handlers see the button state
        ' already matching CanClose.
        RaiseEvent CanCloseChanged(Me, New RoutedEventArgs(CanCloseChangedEvent))
    End Sub

    Public Shared ReadOnly CanCloseChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("CanCloseChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(MobileProgressWindow))
    ''' <summary>
    ''' The custom accessors store handlers in WPF's routed-event system, so handlers attached in
    ''' XAML and in code share one list.
    ''' </summary>
    Public Custom Event CanCloseChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(CanCloseChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(CanCloseChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            ' The sender argument is ignored; the routed event system sets the source to this
            ' window.
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

End Class
