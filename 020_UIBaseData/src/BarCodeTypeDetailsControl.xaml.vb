''' <summary>
''' Declares the bar code type details control class and adds no members.
''' </summary>
Public Class BarCodeTypeDetailsControl
End Class
