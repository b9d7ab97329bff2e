''' <summary>
''' Code-behind class for this control, declaring no members of its own.
''' </summary>
Public Class DispoShortPartDetailsControl

End Class
