Imports System.Windows.Controls

''' <summary>
''' Represents the main user control for the cash drop windows pane.
''' </summary>
Public Class CashDropMainControl

End Class
