' WPF value converter that negates a Boolean binding value in both directions.
Imports System.Globalization
Imports System.Windows.Data

Friend NotInheritable Class InverseBooleanConverter
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        If TypeOf value Is Boolean Then Return Not CBool(value)
        ' Any non-Boolean value converts to True; for example, Nothing gives True.
        Return True
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        If TypeOf value Is Boolean Then Return Not CBool(value)
        ' On the way back, a non-Boolean value falls back to False instead.
        Return False
    End Function

End Class
