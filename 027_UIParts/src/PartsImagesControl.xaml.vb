''' <summary>
''' Interaction logic for PartsImagesControl.xaml
''' </summary>
Partial Public Class PartsImagesControl
End Class
