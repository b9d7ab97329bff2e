Imports System.Globalization
Imports System.Windows.Data

Namespace Global.Ixtelix.Windows.Converters

    ''' <summary>
    ''' Kehrt einen Boolean-Wert um.
    ''' </summary>
    Public Class NotConverter
        Implements IValueConverter

        ''' <summary>
        ''' Nothing counts as False, so an unset binding source shows as True. Any other value goes
        ''' through CBool, and a value CBool cannot convert raises an exception.
        ''' </summary>
        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
            Return Not CBool(If(value, False))
        End Function

        ''' <summary>
        ''' Negation is its own inverse, so writing back uses the same rule: True becomes False, and
        ''' False or Nothing becomes True.
        ''' </summary>
        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
            Return Not CBool(If(value, False))
        End Function

    End Class

End Namespace
