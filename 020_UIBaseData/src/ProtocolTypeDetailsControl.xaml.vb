''' <summary>
''' Declares the protocol type details control class and adds no members.
''' </summary>
Public Class ProtocolTypeDetailsControl
End Class
