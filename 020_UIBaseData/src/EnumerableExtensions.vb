Imports System.Collections
Imports System.Runtime.CompilerServices

''' <summary>
''' Count and FirstOrDefault for the untyped lists GridControl gets through ItemsSourceInfo.
''' </summary>
Friend Module EnumerableExtensions

    <Extension()>
    Public Function Count(source As IEnumerable) As Integer
        Dim n As Integer = 0
        For Each itm As Object In source
            n += 1
        Next
        Return n
    End Function

    <Extension()>
    Public Function FirstOrDefault(source As IEnumerable) As Object
        For Each itm As Object In source
            Return itm
        Next
        Return Nothing
    End Function

End Module
