' Formats a bound date as text with the general "G" pattern of the current culture, and parses
' edited text back to a Date.
Imports System
Imports System.Windows.Data
Imports System.Globalization

Public Class DateConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Nothing for a Date is its default value, so a null value and the minimum date both show
        ' as an empty string.
        If value IsNot Nothing AndAlso CDate(value) <> Nothing Then

            ' lokalisiert DateTime ausgeben

            Return CDate(value).ToString("G")
        End If

        Return String.Empty
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Dim result As Date

        If Date.TryParse(value.ToString(), result) Then
            Return result
        End If

        ' Text that does not parse as a date goes back unchanged.
        Return value
    End Function
End Class
