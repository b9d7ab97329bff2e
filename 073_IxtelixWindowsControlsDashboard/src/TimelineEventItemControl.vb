Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The control that shows one event on a timeline; DragStyle is its style while it is dragged.
''' </summary>
Public Class TimelineEventItemControl
    Inherits ContentControl

    Public Shared ReadOnly DragStyleProperty As DependencyProperty = DependencyProperty.Register("DragStyle", GetType(Style), GetType(TimelineEventItemControl), New FrameworkPropertyMetadata(Nothing))

    Public Property DragStyle As Style
        Get
            Return CType(GetValue(DragStyleProperty), Style)
        End Get
        Set(value As Style)
            SetValue(DragStyleProperty, value)
        End Set
    End Property
End Class
