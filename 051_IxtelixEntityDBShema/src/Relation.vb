Imports System.ComponentModel
Imports System.Xml.Serialization

Imports Ixtelix.Core

''' <summary>
''' Eine Fremdschlüssel-Relation: die Tabelle, die sie hält (FkTable), verweist auf die
''' Primärschlüssel-Tabelle (PkTable).
''' </summary>
<Serializable()>
<XmlType()>
Public Class Relation
  Inherits BaseObject

  ''' <summary>
  ''' Kept under the data key "Name"; ToString returns it.
  ''' </summary>
  <XmlAttribute()>
  Public Property Name As String
    Get
      Return GetData(Of String)("Name", "")
    End Get
    Set(value As String)
      SetData(Of String)("Name", value)
    End Set
  End Property

  ''' <summary>
  ''' Only the id of the primary-key table is stored; PkTable turns it into a Table by lookup, and
  ''' the getter returns Guid.Empty while unset.
  ''' </summary>
  <XmlAttribute()>
  Public Property PkTableId As Guid
    Get
      Return GetData(Of Guid)("PkTableId", Guid.Empty)
    End Get
    Set(value As Guid)
      SetData(Of Guid)("PkTableId", value)
    End Set
  End Property

  ''' <summary>
  ''' Was mit den abhängigen Zeilen geschieht, wenn eine Zeile der Primärschlüssel-Tabelle
  ''' gelöscht wird.
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue(DependencyUpdateAction.CanNotDelete)>
  Public Property DependencyDataAction As DependencyUpdateAction
    Get
      ' When the value is CanNotDelete, the getter's fallback and the DefaultValue match, so the
      ' attribute is left out of the file.
      Return GetData(Of DependencyUpdateAction)("DependencyDataAction", DependencyUpdateAction.CanNotDelete)
    End Get
    Set(value As DependencyUpdateAction)
      SetData(Of DependencyUpdateAction)("DependencyDataAction", value)
    End Set
  End Property

  ''' <summary>
  ''' Marks the relation as removed without taking it out of the list; Table.PkRelations and
  ''' Table.GetRelations skip relations that carry this flag.
  ''' </summary>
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
  ''' Created on first access and handed this relation, so each RelationColumn can reach it through
  ''' its parent list.
  ''' </summary>
  <XmlElement("RelationColumn")>
  Public ReadOnly Property RelationColumns As RelationColumns
    Get
      If GetRelObject(Of RelationColumns)("RelationColumns") Is Nothing Then SetRelObject(Of RelationColumns)("RelationColumns", New RelationColumns(Me))
      Return GetRelObject(Of RelationColumns)("RelationColumns")
    End Get
  End Property

  ''' <summary>
  ''' Derived from the parent list: Nothing when the relation is not inside a Relations collection
  ''' or that collection has no table.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property FkTable As Table
    Get
      Return TryCast(Parent, Relations)?.Table
    End Get
  End Property

  ''' <summary>
  ''' Die Primärschlüssel-Tabelle in der Version der FkTable; steht sie in einer früheren Version,
  ''' wird sie in deren Ansicht gesucht.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property PkTable As Table
    Get
      ' Without an FK table there is no version to search, so the PK table cannot be resolved.
      Dim ver As DBVersion = FkTable?.Version
      If ver Is Nothing Then Return Nothing
      Dim tbl As Table = ver.Tables.ItemById(PkTableId)
      ' A table that only an earlier version defines is missing from ver.Tables, so the search
      ' falls back to the version's view; the IsView check keeps a view from searching a view
      ' again.
      If tbl Is Nothing AndAlso Not ver.IsView AndAlso ver.DBDefinitionFile IsNot Nothing Then tbl = ver.View.Tables.ItemById(PkTableId)
      Return tbl
    End Get
  End Property

  ''' <summary>
  ''' Die Spalten als Text, z.B. "AddressId" oder mit Tabelle "Invoices.AddressId".
  ''' </summary>
  ''' <param name="withTableName">Den Tabellennamen voranstellen.</param>
  ''' <param name="fkColumns">Die Spalten der Fremdschlüssel-Tabelle, sonst die der Primärschlüssel-Tabelle.</param>
  Public Function GetColumnInfo(withTableName As Boolean, fkColumns As Boolean) As String
    ' Only this table is used as a name prefix; the columns themselves come from each pair below.
    Dim tbl As Table = If(fkColumns, FkTable, PkTable)
    ' Each pair gives either its FK or its PK column, and pairs whose column cannot be resolved
    ' are dropped. Example: pairs AddressId and CompanyId with withTableName and fkColumns set
    ' give "Invoices.AddressId, Invoices.CompanyId"; if PkTable is Nothing, every PkColumn is
    ' Nothing and the result is "".
    Dim names = RelationColumns.Select(Function(itm) If(fkColumns, itm.FkColumn, itm.PkColumn)).
                                Where(Function(col) col IsNot Nothing).
                                Select(Function(col) If(withTableName AndAlso tbl IsNot Nothing, tbl.Name & "." & col.Name, col.Name))
    ' Returns "" when there are no pairs or none of their columns resolve.
    Return String.Join(", ", names)
  End Function

  ''' <summary>
  ''' Shows the relation's name, or "" when unset.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class

''' <summary>
''' Ein Spaltenpaar einer Relation.
''' </summary>
<Serializable()>
<XmlType()>
Public Class RelationColumn
  Inherits BaseObject

  ''' <summary>
  ''' Id of the column in the FK table; it is resolved through FkColumn.
  ''' </summary>
  <XmlAttribute()>
  Public Property FkColumnId As Guid
    Get
      Return GetData(Of Guid)("FkColumnId", Guid.Empty)
    End Get
    Set(value As Guid)
      SetData(Of Guid)("FkColumnId", value)
    End Set
  End Property

  ''' <summary>
  ''' Id of the column in the PK table; it is resolved through PkColumn.
  ''' </summary>
  <XmlAttribute()>
  Public Property PkColumnId As Guid
    Get
      Return GetData(Of Guid)("PkColumnId", Guid.Empty)
    End Get
    Set(value As Guid)
      SetData(Of Guid)("PkColumnId", value)
    End Set
  End Property

  ''' <summary>
  ''' Nothing when this pair is not held in a RelationColumns list.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property Relation As Relation
    Get
      Return TryCast(Parent, RelationColumns)?.Relation
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property FkColumn As Column
    Get
      ' Any Nothing along relation, FK table or lookup gives Nothing.
      Return Relation?.FkTable?.Columns.ItemById(FkColumnId)
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property PkColumn As Column
    Get
      ' Goes through Relation.PkTable, so the column may come from an earlier version's view.
      Return Relation?.PkTable?.Columns.ItemById(PkColumnId)
    End Get
  End Property

End Class

''' <summary>
''' The column pairs of one relation, which each pair reaches through its parent list.
''' </summary>
<Serializable()>
Public Class RelationColumns
  Inherits BaseObjects(Of RelationColumn)

  <NonSerialized()> Private ReadOnly _relation As Relation

  Friend Sub New(relation As Relation)
    _relation = relation
  End Sub

  Public ReadOnly Property Relation As Relation
    Get
      Return _relation
    End Get
  End Property

End Class

''' <summary>
''' Relationen einer Tabelle: ihre eigenen (als Besitzer) oder eine Zusammenstellung.
''' </summary>
<Serializable()>
Public Class Relations
  Inherits BaseObjects(Of Relation)

  <NonSerialized()> Private ReadOnly _table As Table
  ''' <summary>
  ''' True for a table's own relations (Table.Relations); False for the lists that PkRelations and
  ''' GetRelations build.
  ''' </summary>
  Private ReadOnly _ownsItems As Boolean

  Friend Sub New(table As Table, ownsItems As Boolean)
    _table = table
    _ownsItems = ownsItems
  End Sub

  Public ReadOnly Property Table As Table
    Get
      Return _table
    End Get
  End Property

  ''' <summary>
  ''' Nothing when the table or its version is missing.
  ''' </summary>
  Public ReadOnly Property DBDefinitionFile As DBDefinitionFile
    Get
      Return _table?.Version?.DBDefinitionFile
    End Get
  End Property

  ''' <summary>
  ''' Passes on the flag given to the constructor.
  ''' </summary>
  Protected Overrides ReadOnly Property OwnsItems As Boolean
    Get
      Return _ownsItems
    End Get
  End Property

End Class
