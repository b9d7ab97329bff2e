''' <summary>
''' Declares the control's class, which adds no members or event handlers here.
''' </summary>
Public Class CheckoutRegisterControl

End Class
