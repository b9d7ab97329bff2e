Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module ObjectExtensions

    ''' <summary>
    ''' Kopiert die Werte der lesbaren Eigenschaften von source auf die beschreibbaren Eigenschaften
    ''' gleichen Namens von target, ausser den genannten; ein Wert wird in den Typ der Zieleigenschaft
    ''' umgewandelt (Single → Double, Integer → Integer? …).
    ''' </summary>
    <Extension()>
    Public Sub CopyPropertyValues(source As Object, target As Object, ParamArray excludeProperties() As String)
        If source Is Nothing Then Throw New ArgumentNullException(NameOf(source))
        If target Is Nothing Then Throw New ArgumentNullException(NameOf(target))
        Dim excluded As New HashSet(Of String)(If(excludeProperties, {}), StringComparer.OrdinalIgnoreCase)
        For Each srcProp In source.GetType().GetProperties()
            If Not srcProp.CanRead OrElse srcProp.GetIndexParameters().Length > 0 OrElse excluded.Contains(srcProp.Name) Then Continue For
            Dim tgtProp = target.GetType().GetProperty(srcProp.Name)
            If tgtProp Is Nothing OrElse Not tgtProp.CanWrite OrElse tgtProp.GetSetMethod() Is Nothing OrElse tgtProp.GetIndexParameters().Length > 0 Then Continue For
            Dim value As Object = srcProp.GetValue(source)
            Dim tgtType As Type = If(Nullable.GetUnderlyingType(tgtProp.PropertyType), tgtProp.PropertyType)
            If value IsNot Nothing AndAlso Not tgtType.IsInstanceOfType(value) Then
                value = If(tgtType.IsEnum, [Enum].ToObject(tgtType, value), Convert.ChangeType(value, tgtType, CultureInfo.InvariantCulture))
            End If
            If value Is Nothing AndAlso tgtProp.PropertyType.IsValueType AndAlso Nullable.GetUnderlyingType(tgtProp.PropertyType) Is Nothing Then Continue For
            tgtProp.SetValue(target, value)
        Next
    End Sub

End Module
