Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Theming

    ''' <summary>
    ''' The resources a control merges for its look. FocusableCtrlResourceKey names the style of a
    ''' control, looked up in the resources it can reach.
    ''' </summary>
    Public Class IxtelixResourceDictionary
        Inherits ResourceDictionary

        Public Shared ReadOnly FocusableCtrlResourceKeyProperty As DependencyProperty = DependencyProperty.RegisterAttached(
            "FocusableCtrlResourceKey", GetType(String), GetType(IxtelixResourceDictionary), New PropertyMetadata(Nothing, AddressOf OnFocusableCtrlResourceKeyChanged))

        Public Shared Function GetFocusableCtrlResourceKey(element As DependencyObject) As String
            Return CStr(element.GetValue(FocusableCtrlResourceKeyProperty))
        End Function

        Public Shared Sub SetFocusableCtrlResourceKey(element As DependencyObject, value As String)
            element.SetValue(FocusableCtrlResourceKeyProperty, value)
        End Sub

        ''' <summary>
        ''' The control gets the style of that key once it is loaded (when one is found).
        ''' </summary>
        Private Shared Sub OnFocusableCtrlResourceKeyChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
            Dim element = TryCast(d, FrameworkElement)
            If element Is Nothing OrElse String.IsNullOrEmpty(CStr(e.NewValue)) Then Return
            If element.IsLoaded Then
                ApplyStyle(element)
            Else
                AddHandler element.Loaded, Sub(s, args) ApplyStyle(element)
            End If
        End Sub

        Private Shared Sub ApplyStyle(element As FrameworkElement)
            Dim key As String = GetFocusableCtrlResourceKey(element)
            If String.IsNullOrEmpty(key) Then Return
            Dim style = TryCast(element.TryFindResource(key), Style)
            If style IsNot Nothing Then element.Style = style
        End Sub

    End Class

    ''' <summary>
    ''' Hands on the value at PropertyPath (dotted property names, e.g. "DataContext.Prio.Count")
    ''' of the bound object; FallbackValue where the path does not lead to a value.
    ''' </summary>
    Public Class ViewModelToPropertyConverter
        Implements IValueConverter

        Public Property PropertyPath As String

        Public Property FallbackValue As Object

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Dim current As Object = value
            If Not String.IsNullOrEmpty(PropertyPath) Then
                For Each name As String In PropertyPath.Split("."c)
                    If current Is Nothing Then Exit For
                    Dim prop = current.GetType().GetProperty(name)
                    current = If(prop Is Nothing, Nothing, prop.GetValue(current))
                Next
            End If
            Return If(current, FallbackValue)
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Throw New NotSupportedException()
        End Function

    End Class

End Namespace
