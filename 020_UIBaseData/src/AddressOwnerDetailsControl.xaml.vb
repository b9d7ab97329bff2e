''' <summary>
''' Declares the address owner details control class and adds no members.
''' </summary>
Public Class AddressOwnerDetailsControl
End Class
