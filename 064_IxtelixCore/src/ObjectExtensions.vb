Imports System.Reflection
Imports System.Runtime.CompilerServices

Public Module ObjectExtensions

    ''' <summary>
    ''' Kopiert die Werte (Werttypen und Strings) aller gleichnamigen, les- und schreibbaren
    ''' Eigenschaften von source nach target, ausser den in excludeProperties genannten; eine Zahl
    ''' auch in einen anderen Zahlentyp (z.B. Single nach Double).
    ''' </summary>
    <Extension()>
    Public Sub CopyPropertyValues(source As Object, target As Object, ParamArray excludeProperties() As String)
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        If target Is Nothing Then Throw New ArgumentNullException(NameOf(target))
        Dim excluded As New HashSet(Of String)(If(excludeProperties, New String() {}), StringComparer.OrdinalIgnoreCase)
        For Each srcProp As PropertyInfo In source.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If excluded.Contains(srcProp.Name) OrElse Not srcProp.CanRead OrElse srcProp.GetIndexParameters().Length > 0 Then Continue For
            If Not (srcProp.PropertyType.IsValueType OrElse srcProp.PropertyType Is GetType(String)) Then Continue For
            Dim trgProp As PropertyInfo = target.GetType().GetProperty(srcProp.Name, BindingFlags.Public Or BindingFlags.Instance)
            If trgProp Is Nothing OrElse Not trgProp.CanWrite OrElse trgProp.GetSetMethod() Is Nothing OrElse trgProp.GetIndexParameters().Length > 0 Then Continue For
            Dim assignable As Boolean = trgProp.PropertyType.IsAssignableFrom(srcProp.PropertyType)
            If Not assignable AndAlso Not (srcProp.PropertyType.IsNumericType() AndAlso trgProp.PropertyType.IsNumericType()) Then Continue For
            Dim value As Object = srcProp.GetValue(source, Nothing)
            ' Eine Zahl wird in den Zahlentyp des Ziels umgewandelt.
            If Not assignable AndAlso value IsNot Nothing Then value = Convert.ChangeType(value, If(Nullable.GetUnderlyingType(trgProp.PropertyType), trgProp.PropertyType), Globalization.CultureInfo.InvariantCulture)
            trgProp.SetValue(target, value, Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Entfernt die führenden und abschliessenden Leerzeichen jedes Elements.
    ''' </summary>
    <Extension()>
    Public Sub RemoveSpaces(values() As String)
        If values Is Nothing Then Return
        For i = 0 To values.Length - 1
            If values(i) IsNot Nothing Then values(i) = values(i).Trim()
        Next
    End Sub

End Module
