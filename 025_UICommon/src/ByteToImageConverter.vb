' Turns a byte array from a binding into a WPF BitmapImage that decodes from a MemoryStream over
' those bytes. A null value or one that is not a byte array yields Nothing, and converting back
' always returns Nothing.
Imports System
Imports System.IO
Imports System.Windows.Data
Imports System.Globalization

Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging

Public Class ByteToImageConverter
    Implements IValueConverter

    Private Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If (value Is Nothing) Then
            Return Nothing
        End If
        Dim bytes As Byte() = TryCast(value, Byte())

        If (bytes Is Nothing) Then
            Return Nothing
        End If
        Dim bmimage As New BitmapImage()
        Dim stream As New MemoryStream(bytes)

        ' StreamSource only takes effect when it is set between BeginInit and EndInit.
        bmimage.BeginInit()
        bmimage.StreamSource = stream

        bmimage.EndInit()

        Return bmimage
    End Function

    Private Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Return Nothing
    End Function
End Class
