''' <summary>
''' Interaction logic for PartsDispoControl.xaml
''' </summary>
Partial Public Class PartsDispoControl
End Class
