Imports System.Windows

''' <summary>
''' Provides functionality that enables disabling the close button (X) for a window.
''' </summary>
Public NotInheritable Class CloseButtonBehavior
    ''' <summary>
    ''' Only shared members are used, so no instances are created.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Sets a value to indicate whether the close button is enabled.
    ''' </summary>
    ''' <param name="d">The dependency object of the window (specifically provided to support XAML binding).</param>
    ''' <param name="value">The new value for the property.</param>
    Public Shared Sub SetIsEnabled(ByVal d As DependencyObject, ByVal value As Boolean)
        d.SetValue(IsEnabledProperty, value)
    End Sub

    ''' <summary>
    ''' Gets a value to indicate whether the close button is enabled.
    ''' </summary>
    Public Shared Function GetIsEnabled(ByVal d As DependencyObject) As Boolean
        ' GetValue returns Object, which is converted to Boolean here.
        Return d.GetValue(IsEnabledProperty)
    End Function

    ''' <summary>
    ''' The dependency property that indicates whether the close button is enabled.
    ''' </summary>
    Public Shared ReadOnly IsEnabledProperty As DependencyProperty =
        DependencyProperty.RegisterAttached(
            Name:="IsEnabled",
            PropertyType:=GetType(Boolean),
            OwnerType:=GetType(CloseButtonBehavior),
            DefaultMetadata:=New PropertyMetadata(True, AddressOf OnIsEnabledChanged))

    ''' <summary>
    ''' Performs actions when the <see cref="IsEnabledProperty"/> value changes.
    ''' </summary>
    ''' <param name="d">The <see cref="DependencyObject"/> owning the changed <see cref="IsEnabledProperty"/>.</param>
    ''' <param name="e">Informations about the changed value.</param>
    Private Shared Sub OnIsEnabledChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' On objects that are not a Window, the value is stored but has no visible effect.
        Dim win As Window = TryCast(d, Window)
        If win IsNot Nothing Then
            ' The callback runs only on a change from the default True. Setting True on a
            ' window that never had False does nothing here.
            WindowSystemMenu.SetCloseButtonEnabled(win, e.NewValue)
        End If
    End Sub
End Class
