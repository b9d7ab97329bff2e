' Extension methods for WPF windows. One runs an action on the Window that a templated element
' belongs to; the other returns a window's native handle.
Imports System.Windows

Public Module LocalExtencions

  <Runtime.CompilerServices.Extension()>
  Public Sub ForWindowFromTemplate(templateFrameworkElement As Object, action As Action(Of Window))
    ' CType throws if the argument is not a FrameworkElement. If the TemplatedParent is not a
    ' Window, the action is skipped.
    Dim window As Window = TryCast(CType(templateFrameworkElement, FrameworkElement).TemplatedParent, Window)

    If window IsNot Nothing Then
      action(window)
    End If
  End Sub

  <Runtime.CompilerServices.Extension()>
  Public Function GetWindowHandle(window As Window) As IntPtr
    Dim windowInteropHelper As New System.Windows.Interop.WindowInteropHelper(window)
    ' The handle is IntPtr.Zero until the window's native source has been created.
    Return windowInteropHelper.Handle
  End Function

End Module
