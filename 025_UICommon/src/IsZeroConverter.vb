' Converts a numeric binding value to True when it equals zero after conversion with CSng, and to
' False otherwise; ConvertBack throws, so it suits one-way bindings only.
Imports System
Imports System.Windows.Data
Imports System.Globalization

Public Class IsZeroConverter
    Implements IValueConverter

    Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If CSng(value) = 0 Then
            Return True
        Else

            Return False
        End If
    End Function

    Private Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException()
    End Function
End Class
