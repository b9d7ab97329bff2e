''' <summary>
''' Button bar bound to the view model's PrintProtCommand and CloseWinCommand.
''' </summary>
Public Class ProtocolShowControl
End Class
