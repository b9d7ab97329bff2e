''' <summary>
''' Declares the control class, which adds no members of its own here.
''' </summary>
Public Class AddressZipDetailsControl

End Class
