Imports System.Windows
Imports System.Windows.Controls

Namespace Global.Ixtelix.Windows.Controls

    ''' <summary>
    ''' Shows one of its children at a time: the one at Position (0 = the first); the others are
    ''' collapsed.
    ''' </summary>
    Public Class FluidView
        Inherits Grid

        ''' <summary>
        ''' The default of 0 shows the first child. The callback runs only when the value actually
        ''' changes.
        ''' </summary>
        Public Shared ReadOnly PositionProperty As DependencyProperty = DependencyProperty.Register(
            "Position", GetType(Integer), GetType(FluidView), New PropertyMetadata(0, AddressOf OnPositionChanged))

        Public Property Position As Integer
            Get
                Return CInt(GetValue(PositionProperty))
            End Get
            Set(value As Integer)
                SetValue(PositionProperty, value)
            End Set
        End Property

        Private Shared Sub OnPositionChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            CType(d, FluidView).ShowPosition()
        End Sub

        Protected Overrides Sub OnInitialized(e As EventArgs)
            MyBase.OnInitialized(e)
            ' A Position applied before the children existed had nothing to hide. Running it again
            ' after initialization covers children added from markup.
            ShowPosition()
        End Sub

        Private Sub ShowPosition()
            For i As Integer = 0 To Children.Count - 1
                ' A Position outside 0 to Count - 1 collapses every child; for example, -1, or 5
                ' with 3 children. Children added later keep their own visibility until Position
                ' changes.
                Children(i).Visibility = If(i = Position, Visibility.Visible, Visibility.Collapsed)
            Next
        End Sub

    End Class

End Namespace
