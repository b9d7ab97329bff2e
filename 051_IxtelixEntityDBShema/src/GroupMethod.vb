Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Eine Gruppe, nach der die Tabellen der ganzen Definition geordnet werden.
''' </summary>
<Serializable()>
<XmlType()>
Public Class Group
  Inherits BaseObject

  ''' <summary>
  ''' Kept in the object's data under the key "Name" and written as an XML attribute; the getter
  ''' falls back to "" when no value has been set.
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
  ''' Because the DefaultValue matches the getter's fallback, XmlSerializer leaves the attribute out
  ''' of the file whenever the description is empty.
  ''' </summary>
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

  ''' <summary>
  ''' Lists and bound controls show the group by its name, or "" if none has been set.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class

''' <summary>
''' Die Gruppen der Definition; die Gruppen einer Version sind eine Zusammenstellung daraus.
''' </summary>
<Serializable()>
Public Class Groups
  Inherits BaseObjects(Of Group)

  ''' <summary>
  ''' Back references are marked NonSerialized and set only by the constructors; _version stays
  ''' Nothing for the definition's own list.
  ''' </summary>
  <NonSerialized()> Private ReadOnly _dbDefinition As DBDefinitionFile
  <NonSerialized()> Private ReadOnly _version As DBVersion

  ''' <summary>
  ''' Builds the definition's own group list; with no version set, OwnsItems reports True.
  ''' </summary>
  Friend Sub New(dbDefinition As DBDefinitionFile)
    _dbDefinition = dbDefinition
  End Sub

  ''' <summary>
  ''' Builds a version's selection of groups by adding the given items directly; because a version
  ''' is set, OwnsItems reports False.
  ''' </summary>
  Friend Sub New(dbDefinition As DBDefinitionFile, source As Groups, items As List(Of Group), version As DBVersion)
    _dbDefinition = dbDefinition
    _version = version
    AddRange(items)
  End Sub

  Public ReadOnly Property DBDefinitionFile As DBDefinitionFile
    Get
      Return _dbDefinition
    End Get
  End Property

  Public ReadOnly Property Version As DBVersion
    Get
      Return _version
    End Get
  End Property

  ''' <summary>
  ''' True only for a list made by the first constructor, i.e. one that belongs to the definition
  ''' rather than to a version.
  ''' </summary>
  Protected Overrides ReadOnly Property OwnsItems As Boolean
    Get
      Return _version Is Nothing
    End Get
  End Property

End Class

''' <summary>
''' Eine Methode (SQL-Anweisung) einer Datenbankversion.
''' </summary>
<Serializable()>
<XmlType()>
Public Class Method
  Inherits BaseObject

  ''' <summary>
  ''' Same storage pattern as Group.Name: data key "Name", XML attribute, "" when unset.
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
  ''' Left out of the XML when empty, because the DefaultValue equals the getter's fallback.
  ''' </summary>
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

  ''' <summary>
  ''' Shown by its name, or "" when none is set.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class

''' <summary>
''' The methods of one version; the NonSerialized back reference is set once by the Friend
''' constructor.
''' </summary>
<Serializable()>
Public Class Methods
  Inherits BaseObjects(Of Method)

  <NonSerialized()> Private ReadOnly _version As DBVersion

  Friend Sub New(version As DBVersion)
    _version = version
  End Sub

  Public ReadOnly Property Version As DBVersion
    Get
      Return _version
    End Get
  End Property

End Class
