''' <summary>
''' Holds one header and the tables of a dump. The tables are copied into a read-only list when the
''' object is built, and a null sequence becomes an empty list, so Tables is never null.
''' </summary>
Friend NotInheritable Class DumpDocument

    Private _Header As DumpHeader
    Private _Tables As ObjectModel.ReadOnlyCollection(Of DumpTable)

    Public Sub New(header As DumpHeader, tables As IEnumerable(Of DumpTable))
        _Header = header
        _Tables = New ObjectModel.ReadOnlyCollection(Of DumpTable)((If(tables, Enumerable.Empty(Of DumpTable)())).ToList())
    End Sub

    Public ReadOnly Property Header As DumpHeader
        Get
            Return _Header
        End Get
    End Property

    Public ReadOnly Property Tables As ObjectModel.ReadOnlyCollection(Of DumpTable)
        Get
            Return _Tables
        End Get
    End Property
End Class
