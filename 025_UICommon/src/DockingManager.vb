Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Host of the split panels of a screen. Docking (dragging panels out, floating windows) is not
''' done: the panels are laid out as a plain grid, each where its margins put it.
''' </summary>
Public Class DockingManager
    Inherits Grid
End Class

''' <summary>
''' A titled section of a DockingManager; its children are laid out as in a grid.
''' </summary>
Public Class SplitPanelControl
    Inherits Grid

    Public Shared ReadOnly HeaderProperty As DependencyProperty = DependencyProperty.Register("Header", GetType(Object), GetType(SplitPanelControl))
    Public Shared ReadOnly IconProperty As DependencyProperty = DependencyProperty.Register("Icon", GetType(Object), GetType(SplitPanelControl))
    Public Shared ReadOnly OrientationProperty As DependencyProperty = DependencyProperty.Register("Orientation", GetType(Orientation), GetType(SplitPanelControl), New PropertyMetadata(Orientation.Vertical))

    Public Property Header As Object
        Get
            Return GetValue(HeaderProperty)
        End Get
        Set(value As Object)
            SetValue(HeaderProperty, value)
        End Set
    End Property

    Public Property Icon As Object
        Get
            Return GetValue(IconProperty)
        End Get
        Set(value As Object)
            SetValue(IconProperty, value)
        End Set
    End Property

    Public Property Orientation As Orientation
        Get
            Return CType(GetValue(OrientationProperty), Orientation)
        End Get
        Set(value As Orientation)
            SetValue(OrientationProperty, value)
        End Set
    End Property

End Class
