' Attached Boolean property that gives keyboard focus to the element it is set on whenever its
' value changes to True.
Imports System.Windows

Public NotInheritable Class FocusAttacher

    Public Shared ReadOnly FocusProperty As DependencyProperty = _
        DependencyProperty.RegisterAttached("Focus", GetType(Boolean), GetType(FocusAttacher), _
                                                new PropertyMetadata(False, AddressOf FocusChanged))

    Public Shared Function GetFocus(d As DependencyObject) As Boolean
        Return CBool(d.GetValue(FocusProperty))
    End Function

    Public Shared Sub SetFocus(d As DependencyObject, value As Boolean)
        d.SetValue(FocusProperty, value)
    End Sub

    Private Shared Sub FocusChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Only a change to True acts, so the property must go back to False before focus can be
        ' requested again.
        If CBool(e.NewValue) Then
            Dim ctl As UIElement = DirectCast(sender, UIElement)
            ctl.Focus()
        End If
    End Sub

End Class
