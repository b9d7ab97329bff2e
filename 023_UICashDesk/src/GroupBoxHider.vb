Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Attached IsHidden: a group box with IsHidden True is collapsed (the settings control hides the
''' cash device section this way).
''' </summary>
Public Class GroupBoxHider

    Public Shared ReadOnly IsHiddenProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("IsHidden", GetType(Boolean), GetType(GroupBoxHider),
                                            New PropertyMetadata(False, AddressOf OnIsHiddenChanged))

    Public Shared Function GetIsHidden(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(IsHiddenProperty))
    End Function

    Public Shared Sub SetIsHidden(element As DependencyObject, value As Boolean)
        element.SetValue(IsHiddenProperty, value)
    End Sub

    Private Shared Sub OnIsHiddenChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim box = TryCast(d, GroupBox)
        If box IsNot Nothing Then box.Visibility = If(CBool(e.NewValue), Visibility.Collapsed, Visibility.Visible)
    End Sub

End Class
