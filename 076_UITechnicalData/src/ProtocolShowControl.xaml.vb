''' <summary>
''' Button bar bound to the view model's PrintCommand and CloseCommand.
''' </summary>
Public Class ProtocolShowControl
End Class
