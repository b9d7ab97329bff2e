' Turns any bound value into a Boolean: True for null and for empty or whitespace strings, False
' for everything else, in one direction only.
Imports System.Windows.Data
Imports System.Globalization

Public Class IsNullConverter
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

        ' Whitespace-only text counts as empty, so "  " yields True.
        If TypeOf value Is String Then Return String.IsNullOrWhiteSpace(CType(value, String))

        Return value Is Nothing
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        ' Two-way bindings must not use this converter, because ConvertBack always throws.
        Throw New NotImplementedException
    End Function
End Class
