' WPF value converter that shows an invoice run type as its display name through
' GetInvRunTypeName. It accepts an InvoiceRunType or a raw Int32. Values of any other type, and
' Nothing, pass through as they are. It supports one-way binding only, because ConvertBack throws.
Imports System.Windows.Data
Imports System.Globalization
Imports Api.Invoice
Imports Api.Invoice.Generator

<ValueConversion(GetType(Int32), GetType(String))>
Public Class InvRunTypeToStringConverter
    Implements IValueConverter

#Region "Public Methods"

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        If value IsNot Nothing AndAlso (TypeOf (value) Is InvoiceRunType OrElse TypeOf (value) Is Int32) Then
            ' An Int32 is cast directly to InvoiceRunType before the name lookup.
            Return CType(value, InvoiceRunType).GetInvRunTypeName
        End If

        Return value

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

        Throw New NotImplementedException()

    End Function

#End Region

End Class
