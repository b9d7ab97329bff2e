Imports System.ComponentModel.DataAnnotations
Imports System.Reflection
Imports System.Runtime.CompilerServices

''' <summary>
''' The properties of an entity that its grids show: those whose Display attribute generates a
''' field, in the attribute's order. The line search offers these as searchable fields.
''' </summary>
Friend Module GridPropertyExtensions

    Friend Function GetPropertiesForGrid(entityType As Type) As IEnumerable(Of PropertyInfo)
        If entityType Is Nothing Then Throw New ArgumentNullException(NameOf(entityType))
        Return entityType.GetProperties(BindingFlags.Instance Or BindingFlags.Public) _
                         .Where(Function(pi) If(pi.GetDisplayAttribute()?.GetAutoGenerateField(), False)) _
                         .OrderBy(Function(pi) pi.GetDisplayAttribute().GetOrder().GetValueOrDefault(Integer.MaxValue)).ToList()
    End Function

    <Extension>
    Friend Function GetDisplayAttribute(propInfo As PropertyInfo) As DisplayAttribute
        If propInfo Is Nothing Then Throw New ArgumentNullException(NameOf(propInfo))
        Return propInfo.GetCustomAttribute(Of DisplayAttribute)()
    End Function

End Module
