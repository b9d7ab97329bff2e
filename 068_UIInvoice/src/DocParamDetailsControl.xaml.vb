' Hosts the child detail editors for one document parameter and switches all of them between
' editable and read-only through a single ViewOnly dependency property. A change to ViewOnly runs
' the shared change callback, which forwards to the instance method. That method sets IsEnabled on
' each child control to the opposite of ViewOnly and then raises the bubbling ViewOnlyChanged
' routed event, so ancestors can react after the children are already updated.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api.Common

Partial Public Class DocParamDetailsControl
    Inherits UserControl

#Region " Properties "
    ''' <summary>
    ''' Registered with a default of False, so the editors start enabled, and it binds two-way by
    ''' default, so a binding without an explicit mode writes back to its source.
    ''' </summary>
    Public Shared ReadOnly ViewOnlyProperty As DependencyProperty = DependencyProperty.Register(
    "ViewOnly", GetType(Boolean), GetType(DocParamDetailsControl),
    New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnViewOnlyChanged))

    ''' <summary>
    ''' Bubbles from this control upward through its ancestors.
    ''' </summary>
    Public Shared ReadOnly ViewOnlyChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent(
           "ViewOnlyChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(DocParamDetailsControl))

#Region " Public "
    Public Property ViewOnly As Boolean
        Get
            Return CType(Me.GetValue(ViewOnlyProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(ViewOnlyProperty, value)
        End Set
    End Property
#End Region
#End Region '-- END OF Properties

#Region " Methods "
#Region " Public "
    Sub New()
        InitializeComponent()
    End Sub
#End Region

#Region " Private "
    Private Shared Sub OnViewOnlyChanged(ByVal source As System.Windows.DependencyObject, ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        ' Skips the work when the old and new values are equal, so the children are not reset and
        ' no event is raised for an unchanged value.
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            DirectCast(source, DocParamDetailsControl).OnViewOnlyChanged()
        End If
    End Sub
#End Region
#Region " Protected "
    ''' <summary>
    ''' Applies Not ViewOnly to every editor: ViewOnly = True gives IsEnabled = False throughout,
    ''' and False re-enables them.
    ''' </summary>
    Protected Sub OnViewOnlyChanged()
        Me.ctrlBaseDetailsControl.IsEnabled = Not Me.ViewOnly

        ' Only the grids, key lookups and their labels inside the fees control are toggled here,
        ' so any other part of that control keeps its current IsEnabled.
        Me.ctrlFeesDetailsControl.dgAssemblyFees.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.dgDockingFees.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.gdRecycleFees.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.lbInvAddKey.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.iscInvAddKey.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.lbInvDedKey.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.iscInvDedKey.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.lbPartsPriceListKey.IsEnabled = Not Me.ViewOnly
        Me.ctrlFeesDetailsControl.iscPartsPriceListKey.IsEnabled = Not Me.ViewOnly

        Me.ctrlInvoiceTextsControl.IsEnabled = Not Me.ViewOnly

        Me.ctrlInvoiceSettingsControl.IsEnabled = Not Me.ViewOnly

        Me.ctrlDefaultValuesControl.IsEnabled = Not Me.ViewOnly

        ' Raised last, so handlers already see the children in their new enabled state.
        Dim eArgs As New RoutedEventArgs(ViewOnlyChangedEvent)
        Me.RaiseEvent(eArgs)
    End Sub
#End Region
#End Region '-- END OF Methods

#Region " Events "
    ''' <summary>
    ''' Wraps the routed event in a CLR event so code can subscribe with AddHandler, and a
    ''' RaiseEvent statement routes through the element.
    ''' </summary>
    Public Custom Event ViewOnlyChanged As RoutedEventHandler
        AddHandler(value As System.Windows.RoutedEventHandler)
            Me.AddHandler(ViewOnlyChangedEvent, value)
        End AddHandler
        RemoveHandler(value As System.Windows.RoutedEventHandler)
            Me.RemoveHandler(ViewOnlyChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As System.Windows.RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
#End Region '-- END OF Events
End Class
