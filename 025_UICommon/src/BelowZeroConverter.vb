' Converts a numeric binding value to a Boolean that is True only when the value, converted with
' CSng, is below zero; zero and positive values give False, and converting back throws.
Imports System
Imports System.Windows.Data
Imports System.Globalization

Public Class BelowZeroConverter
    Implements IValueConverter

    Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If CSng(value) >= 0 Then
            Return False
        Else

            Return True
        End If
    End Function

    Private Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
