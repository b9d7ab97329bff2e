' A WPF user control that exposes two Visibility dependency properties and copies each one onto a
' named child element, SecondBtnsGroup or ctrlEditButtons. Setting a property runs the static
' metadata callback, which passes real changes on to an instance method. That method updates the
' child and then raises a bubbling routed event. Callbacks fire only on changes, so until the
' first change the children keep the visibility their markup gives them.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel

Public Class DefineAdrButtonsControl
    Inherits UserControl
    ''' <summary>
    ''' The default is Collapsed, and BindsTwoWayByDefault makes a binding two-way without setting
    ''' Mode.
    ''' </summary>
    Public Shared ReadOnly SecondPartVisibilityProperty As DependencyProperty = DependencyProperty.Register(NameOf(SecondPartVisibility), GetType(Visibility), GetType(DefineAdrButtonsControl),
                                                                                                    New FrameworkPropertyMetadata(Visibility.Collapsed, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSecondPartVisibilityChanged))
    ''' <summary>
    ''' The default is Visible, so edit buttons show unless a value is set or bound.
    ''' </summary>
    Public Shared ReadOnly EditButtonsVisibilityProperty As DependencyProperty = DependencyProperty.Register(NameOf(EditButtonsVisibility), GetType(Visibility), GetType(DefineAdrButtonsControl),
                                                                                                    New FrameworkPropertyMetadata(Visibility.Visible, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnEditButtonsVisibilityChanged))
    ''' <summary>
    ''' Bubbling lets ancestor elements handle the notification without a direct reference to this
    ''' control.
    ''' </summary>
    Public Shared ReadOnly SecondPartVisibilityChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SecondPartVisibilityChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DefineAdrButtonsControl))
    Public Shared ReadOnly EditButtonsVisibilityChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("EditButtonsVisibilityChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DefineAdrButtonsControl))
    ''' <summary>
    ''' This wrapper only forwards to GetValue and SetValue, and VB converts the returned Object to
    ''' Visibility.
    ''' </summary>
    Property SecondPartVisibility As Visibility
        Get
            Return GetValue(SecondPartVisibilityProperty)
        End Get
        Set(value As Visibility)
            SetValue(SecondPartVisibilityProperty, value)
        End Set
    End Property
    Property EditButtonsVisibility As Visibility
        Get
            Return GetValue(EditButtonsVisibilityProperty)
        End Get
        Set(value As Visibility)
            SetValue(EditButtonsVisibilityProperty, value)
        End Set
    End Property
    Private Shared Sub OnSecondPartVisibilityChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' This guard compares the boxed enum values, so assigning an unchanged value raises no
        ' event.
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            ' The cast holds because this callback is registered only for properties owned by this
            ' control type.
            CType(source, DefineAdrButtonsControl).OnSecondPartVisibilityChanged()
        End If
    End Sub
    Private Shared Sub OnEditButtonsVisibilityChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, DefineAdrButtonsControl).OnEditButtonsVisibilityChanged()
        End If
    End Sub
    Protected Sub OnSecondPartVisibilityChanged()
        ' The child is updated before the event is raised, so handlers already see the new layout.
        SecondBtnsGroup.Visibility = SecondPartVisibility
        Dim e1 As RoutedEventArgs = New RoutedEventArgs(SecondPartVisibilityChangedEvent)
        Me.RaiseEvent(e1)
    End Sub
    ''' <summary>
    ''' Adding and removing handlers goes through the routed-event system, so handlers attached in
    ''' XAML or code share one list.
    ''' </summary>
    Public Custom Event SecondPartVisibilityChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(SecondPartVisibilityChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(SecondPartVisibilityChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
    Protected Sub OnEditButtonsVisibilityChanged()
        ' The same pattern applies here: the child is updated first, then the routed event is
        ' raised.
        ctrlEditButtons.Visibility = EditButtonsVisibility
        Dim e1 As RoutedEventArgs = New RoutedEventArgs(EditButtonsVisibilityChangedEvent)
        Me.RaiseEvent(e1)
    End Sub
    Public Custom Event EditButtonsVisibilityChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(EditButtonsVisibilityChangedEvent, value)
        End AddHandler
        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(EditButtonsVisibilityChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
End Class
