Imports System.Runtime.InteropServices

''' <summary>
''' Das Konsolenfenster des Programms.
''' </summary>
Friend Module Win32

  Private Const SW_SHOW As Integer = 5

  <DllImport("kernel32.dll")>
  Private Function GetConsoleWindow() As IntPtr
  End Function

  <DllImport("user32.dll")>
  Private Function ShowWindow(hWnd As IntPtr, nCmdShow As Integer) As Boolean
  End Function

  Public Property ConsoleTitle As String
    Get
      Return Console.Title
    End Get
    Set(value As String)
      Console.Title = value
    End Set
  End Property

  ''' <summary>
  ''' Zeigt das Konsolenfenster (z.B. nach einem Start aus dem Programm heraus).
  ''' </summary>
  Public Sub ShowConsole()
    Dim hWnd As IntPtr = GetConsoleWindow()
    If hWnd <> IntPtr.Zero Then ShowWindow(hWnd, SW_SHOW)
  End Sub

End Module
