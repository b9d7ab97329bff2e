' WPF value converter that shows an invoice run status as its display name through
' GetInvRunStatusName. It accepts either an InvRunStatus or a plain Int32. Any other value,
' including Nothing, is returned unchanged. It works one way only, because ConvertBack throws.
Imports System.Windows.Data
Imports System.Globalization
Imports Api.Invoice.Generator
Imports Api.Invoice

<ValueConversion(GetType(Int32), GetType(String))>
Public Class InvRunStatusToStringConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert

        If value IsNot Nothing AndAlso (TypeOf (value) Is InvRunStatus OrElse TypeOf (value) Is Int32) Then
            ' An Int32 is cast straight to InvRunStatus, so a number with no matching member is
            ' still passed to GetInvRunStatusName.
            Return CType(value, InvRunStatus).GetInvRunStatusName
        End If

        Return value

    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack

        Throw New NotImplementedException()

    End Function

End Class
