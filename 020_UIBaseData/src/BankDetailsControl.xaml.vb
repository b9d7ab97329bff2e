''' <summary>
''' Declares the bank details control class and adds no members.
''' </summary>
Public Class BankDetailsControl
End Class
