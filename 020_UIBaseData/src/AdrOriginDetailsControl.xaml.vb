''' <summary>
''' Declares the address origin details control class and adds no members.
''' </summary>
Public Class AdrOriginDetailsControl
End Class
