Imports System.Runtime.CompilerServices
Imports System.Windows.Input

''' <summary>
''' Gedrückte Zusatztasten eines Tastenereignisses.
''' </summary>
Public Module KeyEventArgsExtensions

    <Extension()>
    Public Function IsKeyCtrlDown(e As KeyEventArgs) As Boolean
        ' Masking tests only the Control flag, so this is still True when Shift or Alt is held
        ' too.
        Return (e.KeyboardDevice.Modifiers And ModifierKeys.Control) = ModifierKeys.Control
    End Function

    <Extension()>
    Public Function IsKeyAltDown(e As KeyEventArgs) As Boolean
        ' Same mask test, for Alt.
        Return (e.KeyboardDevice.Modifiers And ModifierKeys.Alt) = ModifierKeys.Alt
    End Function

    <Extension()>
    Public Function IsKeyShiftDown(e As KeyEventArgs) As Boolean
        ' Same mask test, for Shift.
        Return (e.KeyboardDevice.Modifiers And ModifierKeys.Shift) = ModifierKeys.Shift
    End Function

End Module
