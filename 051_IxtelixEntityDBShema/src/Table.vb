Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Eine Tabelle einer Datenbankversion mit ihren Spalten und den Relationen, in denen sie die
''' Fremdschlüssel-Tabelle ist.
''' </summary>
<Serializable()>
<XmlType()>
Public Class Table
  Inherits BaseObject

  <XmlAttribute()>
  Public Property Name As String
    Get
      Return GetData(Of String)("Name", "")
    End Get
    Set(value As String)
      SetData(Of String)("Name", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue("")>
  Public Property Caption As String
    Get
      Return GetData(Of String)("Caption", "")
    End Get
    Set(value As String)
      SetData(Of String)("Caption", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue("")>
  Public Property Description As String
    Get
      Return GetData(Of String)("Description", "")
    End Get
    Set(value As String)
      SetData(Of String)("Description", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(False)>
  Public Property Deleted As Boolean
    Get
      Return GetData(Of Boolean)("Deleted", False)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("Deleted", value)
    End Set
  End Property

  ''' <summary>
  ''' Der Primärschlüssel besteht aus allen Schlüsselspalten (IsKey); ohne CompositeKey ist er die eine Spalte mit der Nummer 0.
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue(False)>
  Public Property CompositeKey As Boolean
    Get
      Return GetData(Of Boolean)("CompositeKey", False)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("CompositeKey", value)
    End Set
  End Property

  <XmlElement("Column")>
  Public ReadOnly Property Columns As Columns
    Get
      If GetRelObject(Of Columns)("Columns") Is Nothing Then SetRelObject(Of Columns)("Columns", New Columns(Me))
      Return GetRelObject(Of Columns)("Columns")
    End Get
  End Property

  ''' <summary>
  ''' Die Relationen, in denen diese Tabelle die Fremdschlüssel-Tabelle ist.
  ''' </summary>
  <XmlElement("Relation")>
  Public ReadOnly Property Relations As Relations
    Get
      If GetRelObject(Of Relations)("Relations") Is Nothing Then SetRelObject(Of Relations)("Relations", New Relations(Me, True))
      Return GetRelObject(Of Relations)("Relations")
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property Version As DBVersion
    Get
      Return TryCast(Parent, Tables)?.Version
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property ActiveColumns As ReadOnlyCollection(Of Column)
    Get
      Return New ReadOnlyCollection(Of Column)(Columns.Where(Function(itm) Not itm.Deleted).OrderBy(Function(itm) itm.Number).ToList())
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property ColumnCount As Integer
    Get
      Return ActiveColumns.Count
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property PkColumns As ReadOnlyCollection(Of Column)
    Get
      Return New ReadOnlyCollection(Of Column)(ActiveColumns.Where(Function(itm) itm.IsKey).ToList())
    End Get
  End Property

  ''' <summary>
  ''' Die Relationen aller aktiven Tabellen der Version, deren Primärschlüssel-Tabelle diese ist.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property PkRelations As Relations
    Get
      Dim result As New Relations(Me, False)
      Dim ver As DBVersion = Version
      If ver IsNot Nothing Then
        For Each tbl As Table In ver.Tables.ActiveTables
          For Each rel As Relation In tbl.Relations
            If Not rel.Deleted AndAlso rel.PkTableId = Id Then result.Add(rel)
          Next
        Next
      End If
      Return result
    End Get
  End Property

  ''' <summary>
  ''' fkOnly: nur die eigenen Fremdschlüssel; sonst auch die Relationen anderer Tabellen auf diese.
  ''' </summary>
  Public Function GetRelations(fkOnly As Boolean) As Relations
    Dim result As New Relations(Me, False)
    For Each rel As Relation In Relations
      If Not rel.Deleted AndAlso rel.PkTable IsNot Nothing Then result.Add(rel)
    Next
    If Not fkOnly Then
      For Each rel As Relation In PkRelations
        If Not result.Contains(rel) Then result.Add(rel)
      Next
    End If
    Return result
  End Function

  ''' <summary>
  ''' Übernimmt die Spalten und Relationen einer älteren Fassung dieser Tabelle, die hier fehlen.
  ''' </summary>
  Public Sub MergeColumns(olderTable As Table)
    If olderTable Is Nothing OrElse olderTable Is Me Then Exit Sub
    For Each col As Column In olderTable.Columns
      If Columns.ItemById(col.Id) Is Nothing Then Columns.Add(CopyOf(col))
    Next
    For Each rel As Relation In olderTable.Relations
      If Relations.ItemById(rel.Id) Is Nothing Then Relations.Add(CopyOf(rel))
    Next
  End Sub

  ''' <summary>
  ''' Kopie eines Objekts über die XML-Serialisierung (mit gleicher Id).
  ''' </summary>
  Friend Shared Function CopyOf(Of T)(item As T) As T
    Dim xs As New XmlSerializer(GetType(T))
    Using strm As New MemoryStream()
      xs.Serialize(strm, item)
      strm.Seek(0, SeekOrigin.Begin)
      Return DirectCast(xs.Deserialize(strm), T)
    End Using
  End Function

  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class

''' <summary>
''' Die Tabellen einer Datenbankversion.
''' </summary>
<Serializable()>
Public Class Tables
  Inherits BaseObjects(Of Table)

  <NonSerialized()> Private ReadOnly _version As DBVersion

  Friend Sub New(version As DBVersion)
    _version = version
  End Sub

  Public ReadOnly Property Version As DBVersion
    Get
      Return _version
    End Get
  End Property

  Public ReadOnly Property ActiveTables As ReadOnlyCollection(Of Table)
    Get
      Return New ReadOnlyCollection(Of Table)(Me.Where(Function(itm) Not itm.Deleted).ToList())
    End Get
  End Property

  ''' <summary>
  ''' Die aktiven Tabellen, die an einer Relation beteiligt sind.
  ''' </summary>
  Public ReadOnly Property ActiveTablesWithRels As ReadOnlyCollection(Of Table)
    Get
      Return New ReadOnlyCollection(Of Table)(ActiveTables.Where(Function(itm) itm.GetRelations(False).Count > 0).ToList())
    End Get
  End Property

  Public Function Find(name As String) As Table
    Return Me.FirstOrDefault(Function(itm) String.Equals(itm.Name, name, StringComparison.OrdinalIgnoreCase))
  End Function

  ''' <summary>
  ''' Fügt eine Kopie der Tabelle (gleiche Id, Spalten und Relationen) hinzu.
  ''' </summary>
  Public Function CopyTableAndAdd(table As Table) As Table
    If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
    Dim copy As Table = Table.CopyOf(table)
    Add(copy)
    Return copy
  End Function

End Class
