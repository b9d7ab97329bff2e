' Tells whether a WPF key is a letter, a top-row or keypad digit, Backspace or Space, using ranges
' of the Key enumeration.
Imports System.Windows.Input

Public Module DetailsHelper

    Public Function IsLetterOrDigit(key As Key) As Boolean

        Return ((CInt(key) >= 44 And CInt(key) <= 69)) Or
               ((CInt(key) >= 74 And CInt(key) <= 83)) Or
               ((CInt(key) >= 34 And CInt(key) <= 43)) Or
               key = Key.Back Or
               key = Key.Space
    End Function
End Module
