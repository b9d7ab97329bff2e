' Formats import dates for WPF bindings as short-date-plus-short-time text, shows blank text for
' unset dates, and parses such text back using the German culture held in a field.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Runtime.CompilerServices
Imports System.Globalization


Public Class ImportDateConverter
    Implements IValueConverter
    Private ReadOnly CultureInfo As CultureInfo = New CultureInfo("de")
    Private ReadOnly Format As String = "g"
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim d As Date = CDate(value)
        ' Both the default Date value (0001-01-01) and 1900-01-01 count as unset and display as an
        ' empty string.
        If d = Nothing OrElse CDate(value) = #1/1/1900# Then
            Return String.Empty
        End If
        Return d.ToString(Format)
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Date.ParseExact(CStr(value), Format, CultureInfo)
    End Function
End Class
