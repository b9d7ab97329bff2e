' Describes a dump's contents as fixed snapshots: a header, the tables it holds and extra archive
' entries. DumpInfo copies the passed sequences into read-only lists and treats Nothing as empty,
' so later changes to the caller's collections are not seen. The table and additional-content
' entries check their single required string when built and expose only getters.
Imports System
Imports System.Collections.ObjectModel
Imports System.Linq

Public NotInheritable Class DumpInfo
    Private _Header As DumpHeader
    Private _Tables As ReadOnlyCollection(Of DumpInfoTable)
    Private _AdditionalContents As ReadOnlyCollection(Of DumpInfoAdditionalContent)

    Public Sub New(ByVal header As DumpHeader, ByVal tables As IEnumerable(Of DumpInfoTable), ByVal additionalContents As IEnumerable(Of DumpInfoAdditionalContent))
        _Header = header
        ' ToList takes a copy before wrapping, because wrapping the caller's sequence directly
        ' would let its contents change behind the read-only view. Header is stored as given and
        ' may be Nothing.
        _Tables = New ReadOnlyCollection(Of DumpInfoTable)(If(tables, Enumerable.Empty(Of DumpInfoTable)()).ToList())
        _AdditionalContents = New ReadOnlyCollection(Of DumpInfoAdditionalContent)(If(additionalContents, Enumerable.Empty(Of DumpInfoAdditionalContent)()).ToList())
    End Sub

    Public ReadOnly Property Header As DumpHeader
        Get
            Return _Header
        End Get
    End Property

    Public ReadOnly Property Tables As ReadOnlyCollection(Of DumpInfoTable)
        Get
            Return _Tables
        End Get
    End Property

    Public ReadOnly Property AdditionalContents As ReadOnlyCollection(Of DumpInfoAdditionalContent)
        Get
            Return _AdditionalContents
        End Get
    End Property
End Class

Public NotInheritable Class DumpInfoTable
    Private _TableName As String

    Public Sub New(ByVal tableName As String)
        ' Empty or whitespace-only names throw, so every instance has a non-blank table name.
        If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentException(GlobalStrings.ErrTableNameIsEmpty, "tableName")
        _TableName = tableName
    End Sub

    Public ReadOnly Property TableName As String
        Get
            Return _TableName
        End Get
    End Property
End Class

Public NotInheritable Class DumpInfoAdditionalContent
    Private _ArchivePath As String
    Private _IsDirectory As Boolean

    Public Sub New(ByVal archivePath As String, ByVal isDirectory As Boolean)
        ' Follows the same rule as table names, so blank archive paths throw, while IsDirectory is
        ' stored unchecked.
        If String.IsNullOrWhiteSpace(archivePath) Then Throw New ArgumentException(GlobalStrings.ErrArchivePathIsEmpty, "archivePath")
        _ArchivePath = archivePath
        _IsDirectory = isDirectory
    End Sub

    Public ReadOnly Property ArchivePath As String
        Get
            Return _ArchivePath
        End Get
    End Property

    Public ReadOnly Property IsDirectory As Boolean
        Get
            Return _IsDirectory
        End Get
    End Property
End Class
