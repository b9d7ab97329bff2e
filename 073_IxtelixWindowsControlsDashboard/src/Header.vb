''' <summary>
''' One column of a visualizer (an item of HeadersSource): the time its cells stand for.
''' </summary>
Public Class Header
    Public Property HeaderTime As DateTime
End Class
