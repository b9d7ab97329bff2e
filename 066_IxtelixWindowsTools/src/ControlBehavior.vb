Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Attached settings of input controls: RightAligned aligns a text box's text to the right.
''' </summary>
Public NotInheritable Class ControlBehavior

    ''' <summary>
    ''' There are no instances. Only the shared members are used.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The default is False. The callback runs only when the value changes, so a text box where the
    ''' property is never set keeps its own alignment.
    ''' </summary>
    Public Shared ReadOnly RightAlignedProperty As DependencyProperty = DependencyProperty.RegisterAttached(
        "RightAligned", GetType(Boolean), GetType(ControlBehavior), New PropertyMetadata(False, AddressOf OnRightAlignedChanged))

    Public Shared Function GetRightAligned(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(RightAlignedProperty))
    End Function

    Public Shared Sub SetRightAligned(element As DependencyObject, value As Boolean)
        element.SetValue(RightAlignedProperty, value)
    End Sub

    Private Shared Sub OnRightAlignedChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' On elements that are not a TextBox the value is stored but has no effect.
        Dim txb = TryCast(d, TextBox)
        If txb IsNot Nothing Then txb.TextAlignment = If(CBool(e.NewValue), TextAlignment.Right, TextAlignment.Left)
    End Sub

End Class
