' Keeps a two-way-bindable Guid key in step with the selection of the inner iscInvoiceParameter
' selector, and announces each change with a bubbling routed event. A pick in the selector writes
' the property. The property-changed callback then pushes the key back into the selector and
' raises the event. Comparing the old and new values stops the round trip once they match.
Imports System.Windows
Imports System.Windows.Controls

Public Class PrintDefinitionControl
    
    ''' <summary>
    ''' The key defaults to Guid.Empty and binds two-way by default, so a binding to it gets the
    ''' user's pick without setting Mode.
    ''' </summary>
    Public Shared ReadOnly SelectedDocParamKeyProperty As DependencyProperty = DependencyProperty.Register("SelectedDocParamKey", GetType(Guid), GetType(PrintDefinitionControl), New FrameworkPropertyMetadata(Guid.Empty, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnSelectedDocParamKeyChanged))
    Public Shared ReadOnly SelectedDocParamKeyChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("SelectedDocParamKeyChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(PrintDefinitionControl))

    Public Property SelectedDocParamKey() As Guid
        Get
            Dim s = GetValue(SelectedDocParamKeyProperty)
            ' A null stored value maps to Guid.Empty.
            If s Is Nothing Then Return CType(Nothing, Guid) Else Return CType(s, Guid)
        End Get
        Set(value As Guid)
            SetValue(SelectedDocParamKeyProperty, value)
        End Set
    End Property

    Private Shared Sub OnSelectedDocParamKeyChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' The instance handler runs only when the old and new keys differ.
        If Not Object.Equals(e.OldValue, e.NewValue) Then CType(source, PrintDefinitionControl).OnSelectedDocParamKeyChanged()
    End Sub

    Private Sub iscInvoiceParameter_SelectedValueChanged(sender As Object, e As RoutedEventArgs) Handles iscInvoiceParameter.SelectedValueChanged
        Dim value As Object = iscInvoiceParameter.SelectedValue
        ' A cleared selection becomes Guid.Empty, because a Guid cannot hold Nothing.
        SelectedDocParamKey = If(value Is Nothing, CType(Nothing, Guid), CType(value, Guid))
    End Sub

    Protected Sub OnSelectedDocParamKeyChanged()
        ' Keys set from outside, such as through a binding, reach the selector before listeners
        ' are notified.
        iscInvoiceParameter.SelectedValue = SelectedDocParamKey
        Dim e As New RoutedEventArgs(SelectedDocParamKeyChangedEvent)
        [RaiseEvent](e)
    End Sub

    ''' <summary>
    ''' Wraps the registered routed event, so handlers can attach with Handles or AddHandler.
    ''' </summary>
    Public Custom Event SelectedDocParamKeyChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(SelectedDocParamKeyChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(SelectedDocParamKeyChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
End Class
