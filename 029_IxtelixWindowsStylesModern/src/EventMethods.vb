' Defines an attached Boolean property that, when set to True on a TextBox, selects all of its
' text each time it gets focus, unless the box is read-only; the property's change callback
' attaches or detaches the shared GotFocus handler.
Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class EventMethods

    Public Shared ReadOnly SelectAllOnGotFocusProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("SelectAllOnGotFocus",
                                    GetType(Boolean),
                                    GetType(EventMethods),
                                    New PropertyMetadata(False, AddressOf OnSelectAllOnGotFocusChanged))

    Private Sub New()

    End Sub

    Public Shared Function GetSelectAllOnGotFocus(ByVal element As DependencyObject) As Boolean

        Return CBool(element.GetValue(SelectAllOnGotFocusProperty))

    End Function

    Public Shared Sub SetSelectAllOnGotFocus(ByVal element As DependencyObject, ByVal value As Boolean)

        element.SetValue(SelectAllOnGotFocusProperty, value)

    End Sub

    Private Shared Sub OnSelectAllOnGotFocusChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Elements that are not TextBoxes store the value but get no behavior.
        Dim textBox As TextBox = TryCast(d, TextBox)

        If textBox IsNot Nothing Then
            ' Detaching first keeps at most one subscription, so setting True twice does not add
            ' the handler twice, and False leaves none.
            RemoveHandler textBox.GotFocus, AddressOf TextBox_GotFocus
            If CBool(e.NewValue) Then
                AddHandler textBox.GotFocus, AddressOf TextBox_GotFocus
            End If
        End If

    End Sub

    Private Shared Sub TextBox_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs)
        With DirectCast(sender, TextBox)

            ' Read-only boxes keep their current selection.
            If (.IsReadOnly = False) Then
                .SelectAll()
            End If

        End With

    End Sub

End Class
