Imports System.Windows

''' <summary>
''' Base of the program's plain dialog windows (e.g. the cash desk's authorisation dialog).
''' </summary>
Public Class IxtelixWindow
    Inherits Window
End Class
