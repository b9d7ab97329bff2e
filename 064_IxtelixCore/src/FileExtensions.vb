Imports System.IO
Imports System.Text

Public Module FileExtensions

    ''' <summary>
    ''' Ersetzt die Zeichen, die in einem Dateinamen (bei isPath in einem Pfad) nicht erlaubt sind,
    ''' durch replaceChar; ChrW(0) entfernt sie.
    ''' </summary>
    Public Function ValidateFilename(fileName As String, isPath As Boolean, replaceChar As Char) As String
        If fileName Is Nothing Then Return Nothing
        Dim invalid As Char() = If(isPath, Path.GetInvalidPathChars(), Path.GetInvalidFileNameChars())
        Dim result As New StringBuilder(fileName.Length)
        For Each c As Char In fileName
            If Array.IndexOf(invalid, c) < 0 Then
                result.Append(c)
            ElseIf replaceChar <> ChrW(0) Then
                result.Append(replaceChar)
            End If
        Next
        Return result.ToString()
    End Function

End Module
