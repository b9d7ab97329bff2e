Imports System.Runtime.CompilerServices

Public Module TypeExtensions

    ''' <summary>
    ''' Setzt den Text zwischen openChar und closeChar; ChrW(0) als closeChar setzt openChar auf beide Seiten.
    ''' </summary>
    <Extension()>
    Public Function AddBrackets(value As String, openChar As Char, closeChar As Char) As String
        If closeChar = ChrW(0) Then closeChar = openChar
        Return openChar & value & closeChar
    End Function

End Module
