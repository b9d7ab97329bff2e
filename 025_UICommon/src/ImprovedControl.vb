' User control whose WinDataContext property reads and writes the DataContext of the window that
' hosts it, not its own.
Imports System.Windows

Public Class ImprovedControl
    Inherits Controls.UserControl

    Public Property WinDataContext As Object
        Get
            Return Windows.Window.GetWindow(Me).DataContext

        End Get
        Set(value As Object)
            Windows.Window.GetWindow(Me).DataContext = value

        End Set
    End Property


End Class
