''' <summary>
''' Declares the control's class, which holds no members of its own.
''' </summary>
Public Class ShortDispoCreationControl

End Class
