''' <summary>
''' Datumsfeld der Masken (WPF-DatePicker).
''' </summary>
Public Class DatePicker
    Inherits System.Windows.Controls.DatePicker
End Class
