''' <summary>
''' Code-behind for this XAML control, with no members declared here.
''' </summary>
Public Class ScanedObjItmDetailsControl
End Class
