' Reads a type's properties through TypeDescriptor to pick the property names used for an
' existence check. Both list functions keep only writable properties declared on the given type
' itself that lack the SQLite PrimaryKey attribute. One keeps just the names found in a given
' list, the other drops them. Contains supplies the name match both rely on.
Imports System.ComponentModel

Module TypeExtensions
    Friend Function ValidatePropsForCheckIsExists(type As Type, ParamArray include As String()) As String()
        If type Is Nothing Then Throw New ArgumentNullException(NameOf(type))
        ' With no names given, this function returns an empty array, because nothing can match the
        ' list.
        If include Is Nothing Then include = New String() {}

        Dim properties = TypeDescriptor.GetProperties(type)
        Dim list As String() = New String() {}

        For Each prop As PropertyDescriptor In properties
            ' The ComponentType test leaves out properties inherited from base types.
            If prop.IsReadOnly = False AndAlso prop.ComponentType Is type AndAlso Contains(include, prop.Name) AndAlso prop.Attributes(GetType(SQLite.PrimaryKeyAttribute)) Is Nothing Then
                ' Grows the array by one slot per match, copying the existing entries each time.
                ReDim Preserve list(list.Length)
                list(list.Length - 1) = prop.Name
            End If
        Next

        Return list
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetPropsForCheckIsExists(type As Type, ParamArray exclude As String()) As String()
        If type Is Nothing Then Throw New ArgumentNullException(NameOf(type))
        ' With no names given, every eligible property is kept.
        If exclude Is Nothing Then exclude = New String() {}

        Dim properties = TypeDescriptor.GetProperties(type)
        Dim list As String() = New String() {}

        For Each prop As PropertyDescriptor In properties
            If prop.IsReadOnly = False AndAlso prop.ComponentType Is type AndAlso Contains(exclude, prop.Name) = False AndAlso prop.Attributes(GetType(SQLite.PrimaryKeyAttribute)) Is Nothing Then
                ReDim Preserve list(list.Length)
                list(list.Length - 1) = prop.Name
            End If
        Next

        Return list
    End Function

    Private Function Contains(exclude As String(), item As String) As Boolean
        If exclude Is Nothing Then
            Return False
        ElseIf exclude.Length = 0 Then
            Return False
        Else
            Dim tmp = exclude.Where(Function(itm) itm = item).FirstOrDefault()
            ' FirstOrDefault returns Nothing when no name matches, and a match on an empty or
            ' whitespace name is also reported as not found.
            Return Not String.IsNullOrWhiteSpace(tmp)
        End If
    End Function
End Module
