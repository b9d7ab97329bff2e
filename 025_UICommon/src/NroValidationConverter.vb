Imports System
Imports System.Text.RegularExpressions
Imports System.Windows.Data
Imports System.Globalization

Public Class NroValidationConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Digits only, with no sign, separator or space. In .NET, \d also matches non-Latin
        ' Unicode digits.
        Dim regex As New Regex("^\d+$") 'Zulässige Zeichen werden hier festgelegt

        Dim input As String = CType(value, String) 'input ist Trasnformierte View String
        If String.IsNullOrEmpty(input) Then
            Return input
        End If

        If regex.IsMatch(input) Then
            Return input
        Else
            'wenn der latzte eingegebene Buchstabe am Ende nicht Zahl ist, wird dieser gelöscht
            Dim lastLetter As Char = input.Last

            ' Only the last character is dropped. "12a" becomes "12" and "12 " becomes "12", but
            ' "1a2b" returns an empty string.
            If Not regex.IsMatch(lastLetter) Then
                'siehe oben
                input = input.Remove(input.Length - 1)
            End If

            ' A lone disallowed character collapses to an empty string.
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
