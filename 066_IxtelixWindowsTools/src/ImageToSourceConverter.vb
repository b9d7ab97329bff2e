' Binding converter that turns a System.Drawing Icon or Bitmap into a WPF BitmapImage by saving it
' to a memory stream and decoding that stream; other values give Nothing.
Imports System.Windows.Data
Imports System.Windows.Media.Imaging
Imports System.Drawing.Imaging
Imports System.IO

Public Class ImageToSourceConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
        Dim icon = TryCast(value, System.Drawing.Icon)
        If icon IsNot Nothing Then
            Dim s As New MemoryStream()
            icon.Save(s)
            ' Rewinding after the save lets the decoder read from the first byte instead of from
            ' the stream's end.
            s.Seek(0, SeekOrigin.Begin)
            Dim bi As New BitmapImage()
            bi.BeginInit()
            bi.StreamSource = s
            bi.EndInit()
            Return bi
        End If

        Dim bmp = TryCast(value, System.Drawing.Bitmap)
        If bmp IsNot Nothing Then
            Dim s As New MemoryStream()
            bmp.Save(s, ImageFormat.Png)
            s.Seek(0, SeekOrigin.Begin)
            Dim bi As New BitmapImage()
            bi.BeginInit()
            bi.StreamSource = s
            bi.EndInit()
            Return bi
        End If
        Return Nothing
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
        ' Converting back always throws, so bindings that use this converter must be one-way.
        Throw New NotImplementedException
    End Function
End Class
