' Defines a Boolean dependency property, CanOnlyChangeObjItms, that binds two-way by default and
' starts as False. The control raises a bubbling routed event when the value changes. A value
' change goes from SetValue to the shared callback, then to the instance method that raises the
' event. The custom event connects ordinary VB handlers to that routed event.
Imports System.ComponentModel
Imports System.Windows

Public Class TourMngmntControl

    ' Using a DependencyProperty as the backing store for CanOnlyChangeObjItms.  This enables animation, styling, binding, etc...
    Public Shared ReadOnly CanOnlyChangeObjItmsProperty As DependencyProperty =
        DependencyProperty.Register("CanOnlyChangeObjItms",
                                    GetType(Boolean),
                                    GetType(TourMngmntControl),
                                    New FrameworkPropertyMetadata(False,
                                                                  FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                  AddressOf OnCanOnlyChangeObjItmsChanged))
    ''' <summary>
    ''' Bubbling lets parent elements handle the change without holding a reference to this control.
    ''' </summary>
    Public Shared ReadOnly CanOnlyChangeObjItmsChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent("CanOnlyChangeObjItmsChanged",
                                         RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler),
                                         GetType(TourMngmntControl))

    Public Sub New()
        InitializeComponent()
    End Sub

    <DefaultValue(False)>
    Public Property CanOnlyChangeObjItms() As Boolean
        Get
            ' Bindings and styles set the value through the dependency property system, not
            ' through this wrapper. That is why the change logic lives in the callback.
            Return CType(GetValue(CanOnlyChangeObjItmsProperty), Boolean)
        End Get
        Set(ByVal Value As Boolean)
            SetValue(CanOnlyChangeObjItmsProperty, Value)
        End Set
    End Property

    Private Shared Sub OnCanOnlyChangeObjItmsChanged(ByVal source As DependencyObject,
                                                     ByVal e As DependencyPropertyChangedEventArgs)
        ' Equal old and new values raise no event.
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        ' The cast holds because the property is registered on TourMngmntControl, so the source is
        ' this control or a subclass.
        CType(source, TourMngmntControl).OnCanOnlyChangeObjItmsChanged()
    End Sub

    Protected Sub OnCanOnlyChangeObjItmsChanged()
        ' The args carry only the routed event, so handlers read the new value from the control
        ' itself.
        Dim args = New RoutedEventArgs(TourMngmntControl.CanOnlyChangeObjItmsChangedEvent)
        Me.RaiseEvent(args)
    End Sub

    ''' <summary>
    ''' Backing the event with the routed event store lets AddHandler and Handles subscribe to the
    ''' same bubbling event that parents see.
    ''' </summary>
    Public Custom Event CanOnlyChangeObjItmsChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(TourMngmntControl.CanOnlyChangeObjItmsChangedEvent, value)
        End AddHandler

        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(TourMngmntControl.CanOnlyChangeObjItmsChangedEvent, value)
        End RemoveHandler

        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
End Class
