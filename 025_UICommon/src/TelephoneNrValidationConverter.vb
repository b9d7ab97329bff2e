Imports System
Imports System.Text.RegularExpressions
Imports System.Windows.Data
Imports System.Globalization

Public Class TelephoneNrValidationConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Allows digits, parentheses, hyphen, plus, whitespace, double and single quotes,
        ' backslash and slash.
        Dim regex As New Regex("^[0-9\(\)\-\+\s\""\'\\/]+$")
        Dim input As String = CType(value, String) 'input ist Trasnformierte View String
        If String.IsNullOrEmpty(input) Then
            Return input
        End If

        If regex.IsMatch(input) Then
            Return input
        Else
            'wenn der latzte eingegebene Buchstabe am Ende nicht Zahl ist, wird dieser gelöscht
            Dim lastLetter As Char = input.Last

            ' Only the last character is dropped. "123a" becomes "123", but "12a3b" still fails
            ' after dropping "b" and returns an empty string.
            If Not regex.IsMatch(lastLetter) Then
                'siehe oben
                input = input.Remove(input.Length - 1)
            End If

            ' A single disallowed character ends up as an empty string here.
            If String.IsNullOrWhiteSpace(input) Then
                Return input
            End If
            'input wert enthält noch grund Zahlen aber es ist doch noch ein Buchstabe im Wert
            'somit wird ein String.Empty zurũckgegeben und somit eine Ungũltige Eingabe verhindert
            If Not regex.IsMatch(input) Then
                Return String.Empty
            Else
                Return input
            End If

        End If
    End Function

    ''' <summary>
    ''' Passes the edited text to the source unchanged. Filtering only applies on the way to the
    ''' view.
    ''' </summary>
    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return value
    End Function
End Class
