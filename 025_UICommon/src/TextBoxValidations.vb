' Attaches PreviewKeyDown filters to text boxes so that they take only numeric input; a filter
' marks unwanted keys as handled, so the box never receives them. AssignValidation picks the
' filter by TxbValidationType, and ValidateIBAN attaches nothing. The Sng filter steps the caret
' over an existing dot and always lets minus through, while the Str filter allows one decimal
' point.
Imports System.Windows.Controls
Imports System.Windows.Input

Public Module TextBoxValidations
    Public Sub AssignValidation(ByRef txb As TextBox, TxbValidationType As TxbValidationType)
        If txb IsNot Nothing Then
            Select Case TxbValidationType
                Case TxbValidationType.ValidateOnlyNumbersSng
                    AddHandler txb.PreviewKeyDown, AddressOf txb_ValidateNumbersSng
                Case TxbValidationType.ValidateOnlyNumbersStr
                    AddHandler txb.PreviewKeyDown, AddressOf txb_ValidateNumbersStr
            End Select
        End If
    End Sub

    Private Sub txb_ValidateNumbersSng(sender As Object, e As KeyEventArgs)
        Dim txb As TextBox = TryCast(sender, TextBox)
        ' Blocks any key outside the top-row digits (34–43) and keypad digits (74–83) of the Key
        ' enumeration, unless it is one of the listed editing or navigation keys.
        If (CInt(e.Key) < 34 OrElse CInt(e.Key) > 43) AndAlso
        (CInt(e.Key) < 74 OrElse CInt(e.Key) > 83) AndAlso
        (e.Key <> Key.Back AndAlso
        e.Key <> Key.Delete AndAlso
        e.Key <> Key.Right AndAlso
        e.Key <> Key.Left AndAlso
        e.Key <> Key.Tab
        ) Then
            e.Handled = True
        End If
        ' Shift with a top-row digit types a symbol, not a digit, so that is blocked too.
        If (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift AndAlso
        CInt(e.Key) >= 34 AndAlso CInt(e.Key) <= 43 Then
            e.Handled = True
        End If

        ' Inside the text, Backspace after a dot and Delete before a dot only move the caret; in
        ' "12.5" with the caret at index 3, Backspace leaves the text as it is and moves the caret
        ' to index 2.
        If txb.CaretIndex <> 0 AndAlso txb.CaretIndex <> txb.Text.Length Then
            If e.Key = Key.Decimal OrElse e.Key = Key.OemPeriod Then
                If txb.Text(txb.CaretIndex - 1) <> "." Then
                    e.Handled = True
                    txb.CaretIndex += 1
                End If
            End If

            If e.Key = Key.Back Then
                If txb.Text(txb.CaretIndex - 1) = "." Then
                    e.Handled = True
                    txb.CaretIndex -= 1
                End If
            End If

            If e.Key = Key.Delete Then
                If txb.Text(txb.CaretIndex) = "." Then
                    e.Handled = True
                    txb.CaretIndex += 1
                End If
            End If
        End If

        ' This runs last, so minus and keypad subtract pass even though the checks above blocked
        ' them.
        If e.Key = Key.OemMinus OrElse e.Key = Key.Subtract Then
            e.Handled = False 'zum Aktivieren der negativen Zeichen
        End If

    End Sub
    Private Sub txb_ValidateNumbersStr(sender As Object, e As KeyEventArgs)
        Dim txb As TextBox = TryCast(sender, TextBox)
        If (CInt(e.Key) < 34 OrElse CInt(e.Key) > 43) AndAlso
       (CInt(e.Key) < 74 OrElse CInt(e.Key) > 83) AndAlso
       (e.Key <> Key.Back AndAlso
       e.Key <> Key.Delete AndAlso
       e.Key <> Key.Tab AndAlso
       e.Key <> Key.Right AndAlso
       e.Key <> Key.Left AndAlso
       e.Key <> Key.OemPeriod AndAlso
       e.Key <> Key.Decimal
       ) Then
            e.Handled = True
        End If
        If (Keyboard.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift AndAlso
       CInt(e.Key) >= 34 AndAlso CInt(e.Key) <= 43 Then
            e.Handled = True
        End If

        ' A second decimal point is refused: with "3.1" in the box, another dot key press is
        ' swallowed.
        If e.Key = Key.Decimal OrElse e.Key = Key.OemPeriod Then
            If txb.Text.Contains(".") Then
                e.Handled = True
            End If
        End If
    End Sub

    Public Enum TxbValidationType
        ValidateOnlyNumbersSng = 1
        ValidateOnlyNumbersStr = 2
        ValidateIBAN = 3


    End Enum
End Module
