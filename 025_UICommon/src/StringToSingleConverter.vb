' Keeps bound text only while it parses as a Single, dropping characters from the end until it
' does. Blank text becomes an empty string, and converting back passes the value through
' unchanged.
Imports System
Imports System.Windows.Data
Imports System.Globalization

Public Class StringToSingleConverter
    Implements IValueConverter
    
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim str As String = CType(value, String)
        If (String.IsNullOrWhiteSpace(str)) Then
            
            Return String.Empty
        Else
            Dim sin As Single = 0
            If (Single.TryParse(str, sin)) Then 'Falls die enthaltenen Zeichen als Single parsbar sind
                
                Return str 'Geben Sie den Wert zurück
            End If

            ' Example: "12.5x" loses the x and becomes "12.5"; "abc" is cut down to an empty
            ' string, and that ends the loop.
            While (Not Single.TryParse(str, sin) AndAlso Not String.IsNullOrWhiteSpace(str))
                str = str.Remove(str.Length - 1)

            End While

            Return str
        End If

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
