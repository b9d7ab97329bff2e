' Models one numbered database schema version, which holds tables and methods, together with the
' collection that owns such versions. A version can produce a merged view. The view starts as a
' clone made by an XML serialization round trip, and the tables, columns and methods of every
' lower-numbered version in the owning DBDefinitionFile are then folded in while change events and
' checks are switched off. The view is cached under the relation key "View" and dropped when
' tables are added or removed or when the deleted-table filter changes. Equality and ordering rest
' on Number, with IsView also counted for equality, and DBVersions uses them to skip duplicates
' and to hand out numbers starting at 100.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Imports Ixtelix.Core

''' <summary>
''' Repräsentiert eine physische Datenbankversion.
''' </summary>
<Serializable()> _
<System.Xml.Serialization.XmlTypeAttribute()> _
<DefaultProperty("Number")> _
<SRDisplayNameAttribute(GetType(DBVersion), "DisplayName")> _
<SRDescriptionAttribute(GetType(DBVersion), "Description")> _
Public Class DBVersion
  Inherits BaseObject
  Implements IComparable(Of DBVersion)
  Implements ICloneable
  Implements IComboBoxSource

  ''' <summary>
  ''' Remembers which filter built the cached view, so that a request with the other filter value
  ''' discards the cache and rebuilds it.
  ''' </summary>
  Dim _excludeDeletedTables As Boolean
  ''' <summary>
  ''' Set only on the clone that GetView builds, which marks that object as a merged view rather
  ''' than a stored version.
  ''' </summary>
  Dim _isView As Boolean
  ''' <summary>
  ''' Guards GetView against re-entry while the view is being built; a nested call gets whatever is
  ''' cached instead of starting another copy.
  ''' </summary>
  Dim loadingView As Boolean

  ''' <summary>
  ''' Konstruktor, um dynamisch eine Instanz kreieren zu können (Reflection).
  ''' </summary>
  Public Sub New()
    ' Regular instances, including those created by the XML serializer, start as plain versions;
    ' only GetView flips this flag afterwards.
    _isView = False
  End Sub

  ''' <summary>
  ''' Konstruktor, der den Verweis auf die DBDefinition setzt.
  ''' </summary>
  Friend Sub New(ByVal dbDefinition As DBDefinitionFile)
    _isView = False
    ' Fails with ArgumentNullException when no definition is given, so a version made through this
    ' constructor always has its DBDefinitionFile.
    SetDBDefinition(dbDefinition)
  End Sub

  ''' <summary>
  ''' Ermittelt oder legt die physische Datenbankversion mit der ID fest.
  ''' </summary>
  <XmlAttribute()> _
  <Browsable(True)> _
  <DefaultValue(0)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "NumberDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "NumberDescription")> _
  Public Property Number() As Integer
    Get
      ' Unset numbers read as 0, which InsertItem of DBVersions treats as a request for the next
      ' free number.
      Return GetData(Of Integer)("Number", 0)
    End Get
    Set(ByVal value As Integer)
      SetData(Of Integer)("Number", value)
    End Set
  End Property

  ''' <summary>
  ''' Ermittelt den Benutzer, der als letzter eine Änderung vorgenommen hat.
  ''' </summary>
  <XmlAttribute()> _
  <Browsable(True)> _
  <[ReadOnly](True)> _
  <DefaultValue("")> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "EditedByDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "EditedByDescription")> _
  Public Property EditedBy() As String
    Get
      Return GetData(Of String)("EditedBy", "")
    End Get
    Set(ByVal value As String)
      SetData(Of String)("EditedBy", value)
    End Set
  End Property

  <XmlAttribute()> _
  <Browsable(True)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "ModifiedDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "ModifiedDescription")> _
  Public Property Modified() As Date
    Get
      Return GetData(Of Date)("Modified")
    End Get
    Set(ByVal value As Date)
      SetData(Of Date)("Modified", value)
    End Set
  End Property

  <XmlIgnore()> _
  <Browsable(True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "GroupsDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "GroupsDescription")> _
  Public ReadOnly Property Groups() As Groups
    Get
      ' A fresh list copy is passed next to the definition's own group list, so the returned
      ' Groups object does not share the list instance it filters.
      Dim grp As New List(Of Group)

      ' Returns Nothing until the version belongs to a definition, so callers such as Search must
      ' test for that.
      If DBDefinitionFile Is Nothing Then
        Return Nothing
      Else
        grp.AddRange(DBDefinitionFile.Groups)

        Return New Groups(DBDefinitionFile, DBDefinitionFile.Groups, grp, Me)
      End If
    End Get
  End Property

  <XmlElement("Tables", GetType(Tables))> _
  <Browsable(True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "TablesDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "TablesDescription")> _
  Public ReadOnly Property Tables() As Tables
    Get
      ' The collection is created lazily on first access, and the ListChanged handler is attached
      ' only then, so it is attached exactly once per collection instance.
      If GetRelObject(Of Tables)("Tables") Is Nothing Then
        SetRelObject(Of Tables)("Tables", New Tables(Me))
        ' The cast relies on Tables being a BindingList(Of Table); the handler drops the cached
        ' view whenever tables are added or removed.
        AddHandler DirectCast(GetRelObject(Of Tables)("Tables"), BindingList(Of Table)).ListChanged, AddressOf Me.Tables_ListChanged
      End If
      Return GetRelObject(Of Tables)("Tables")
    End Get
  End Property

  <XmlIgnore()> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "ActiveTablesDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "ActiveTablesDescription")> _
  Public ReadOnly Property ActiveTables() As ReadOnlyCollection(Of Table)
    Get
      ' Both active-table lists are delegated to the Tables collection; this version adds no
      ' filtering of its own.
      Return Me.Tables.ActiveTables
    End Get
  End Property

  <XmlIgnore()> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "ActiveTablesWithRelsDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "ActiveTablesWithRelsDescription")> _
  Public ReadOnly Property ActiveTablesWithRels() As ReadOnlyCollection(Of Table)
    Get
      Return Me.Tables.ActiveTablesWithRels
    End Get
  End Property

  <XmlElement("Methods", GetType(Methods))> _
  <Browsable(True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "MethodsDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "MethodsDescription")> _
  Public ReadOnly Property Methods() As Methods
    Get
      ' Created lazily like Tables, but without any change handler, so adding methods does not
      ' invalidate a cached view.
      If GetRelObject(Of Methods)("Methods") Is Nothing Then
        SetRelObject(Of Methods)("Methods", New Methods(Me))
      End If
      Return GetRelObject(Of Methods)("Methods")
    End Get
  End Property

  <XmlIgnore()> _
  <Browsable(True)> _
  <[ReadOnly](True)> _
  <DefaultValue(0)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "TotalColumnsDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "TotalColumnsDescription")> _
  Public ReadOnly Property TotalColumns() As Integer
    Get
      Dim total As Integer = 0

      ' Only active tables count, e.g. two active tables with 4 and 6 columns plus one inactive
      ' table give 10.
      For Each tbl As Table In Tables.ActiveTables
        total += tbl.ColumnCount
      Next
      Return total
    End Get
  End Property

  <XmlIgnore()> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBDefinitionFile), "DisplayName")> _
  <SRDescriptionAttribute(GetType(DBDefinitionFile), "Description")> _
  Public ReadOnly Property DBDefinitionFile() As DBDefinitionFile
    Get
      Return GetRelObject(Of DBDefinitionFile)("DBDefinitionFile")
    End Get
  End Property

  ''' <summary>
  ''' Diese Version und alle Vorgänger-Versionen in einer Version kopiert und
  ''' zurückgeliefert. Ist die Version eine Ansicht, wird sie selbst zurück
  ''' geliefert.
  ''' </summary>
  ''' <remarks>
  '''   Der Aufruf der Eigenschaft View kann zeitintensiv sein!!
  ''' </remarks>
  <XmlIgnore()> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "ViewDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "ViewDescription")> _
  Public ReadOnly Property View() As DBVersion
    Get
      ' A view returns itself, so a view of a view is never built and the exception in GetView is
      ' not reached this way.
      If IsView Then
        Return Me
      Else
        ' The parameterless form always means "include deleted tables", so a cache built with the
        ' filter on is thrown away first.
        If _excludeDeletedTables Then
          SetRelObject(Of DBVersion)("View", Nothing)
        End If
        _excludeDeletedTables = False

        If GetRelObject(Of DBVersion)("View") Is Nothing Then
          SetRelObject(Of DBVersion)("View", GetView(_excludeDeletedTables))
        End If

        Return GetRelObject(Of DBVersion)("View")
      End If
    End Get
  End Property

  ''' <summary>
  ''' Diese Version und alle Vorgänger-Versionen in einer Version kopiert und
  ''' zurückgeliefert. Ist die Version eine Ansicht, wird sie selbst zurück
  ''' geliefert.
  ''' </summary>
  ''' <remarks>
  '''   Der Aufruf der Eigenschaft View kann zeitintensiv sein!!
  ''' </remarks>
  <XmlIgnore()> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "ViewDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "ViewDescription")> _
  Public ReadOnly Property View(ByVal excludeDeletedTables As Boolean) As DBVersion
    Get
      If IsView Then
        Return Me
      Else
        ' The cache holds only one view, so switching the filter value forces a rebuild, which can
        ' be slow.
        If _excludeDeletedTables <> excludeDeletedTables Then
          SetRelObject(Of DBVersion)("View", Nothing)
        End If
        _excludeDeletedTables = excludeDeletedTables

        If GetRelObject(Of DBVersion)("View") Is Nothing Then
          SetRelObject(Of DBVersion)("View", GetView(_excludeDeletedTables))
        End If

        Return GetRelObject(Of DBVersion)("View")
      End If
    End Get
  End Property

  <XmlIgnore()> _
  <Browsable(True)> _
  <[ReadOnly](True)> _
  <DefaultValue(False)> _
  <SRCategoryAttribute(GetType(ResMngr), "CategoryGeneral")> _
  <SRDisplayNameAttribute(GetType(DBVersion), "IsViewDisplayName")> _
  <SRDescriptionAttribute(GetType(DBVersion), "IsViewDescription")> _
  Public ReadOnly Property IsView() As Boolean
    Get
      Return _isView
    End Get
  End Property

  ''' <summary>
  ''' Ermittelt den Anzeigetext. Sollten leere DBVersions enthalten sein, so werden sie "" 
  ''' geliefert.
  ''' </summary>
  <Browsable(False)> _
  Public ReadOnly Property CboDisplayMember() As String Implements Core.IComboBoxSource.CboDisplayMember
    Get
      ' Combo boxes show the same text as ToString, so numbers below 100 show as an empty entry.
      Return ToString()
    End Get
  End Property

  <Browsable(False)> _
  Public ReadOnly Property CboValueMember() As Object Implements Core.IComboBoxSource.CboValueMember
    Get
      ' The value member is the base Id, not Number, so selection stays tied to the object
      ' identity even if the number is edited.
      Return MyBase.Id
    End Get
  End Property

  ''' <summary>
  ''' Liefert den Text. Sind die Versionen leer, so wird "" geliefert.
  ''' </summary>
  Public Overrides Function ToString() As String
    ' Numbers below 100 count as empty versions, e.g. 0 or 42 give "" while 105 gives "105";
    ' Validating uses the same limit.
    If Number < 100 Then
      Return ""
    End If
    Return Number.ToString(CultureInfo.CurrentCulture)
  End Function

  Public Function Search(ByVal searchText As String) As ReadOnlyCollection(Of SearchResult)
    Dim result As New List(Of SearchResult)

    ' Null or empty search text returns an empty read-only list without touching groups, tables or
    ' methods.
    If searchText Is Nothing OrElse String.IsNullOrEmpty(searchText) Then
      Return New ReadOnlyCollection(Of SearchResult)(result)
    End If

    If Groups IsNot Nothing Then
      ' Results are collected in this order: groups, then each table followed by its columns, then
      ' methods.
      For Each grp As Group In Groups
        result.AddRange(grp.Search(searchText))
      Next
    End If
    For Each tbl As Table In Tables
      result.AddRange(tbl.Search(searchText))
      For Each col As Column In tbl.Columns
        result.AddRange(col.Search(searchText))
      Next
    Next
    For Each mthd As Method In Methods
      result.AddRange(mthd.Search(searchText))
    Next

    Return New ReadOnlyCollection(Of SearchResult)(result)
  End Function

  ''' <summary>
  ''' Used by both constructors, Clone, GetView and DBVersions, so every copy points back to the
  ''' same definition as its source.
  ''' </summary>
  Friend Sub SetDBDefinition(ByVal dbDefinition As DBDefinitionFile)
    If dbDefinition Is Nothing Then
      Throw New ArgumentNullException("dbDefinition")
    End If

    SetRelObject(Of DBDefinitionFile)("DBDefinitionFile", dbDefinition, True)
  End Sub

  ''' <summary>
  ''' Erzeugt die Ansicht dieser Version.
  ''' </summary>
  Private Function GetView(ByVal excludeDeletedTables As Boolean) As DBVersion
    ' On re-entry the current cache is returned, which may still be Nothing if the first build has
    ' not stored its result yet.
    If loadingView Then
      Return GetRelObject(Of DBVersion)("View")
    Else
      loadingView = True
    End If

    Try
    If IsView Then
      Throw New InvalidOperationException("Von einer Ansicht kann keine Ansicht aufgerufen werden!")
    End If
    ' A view needs the sibling versions in the definition, so a version not yet added to a list
    ' cannot produce one.
    If DBDefinitionFile Is Nothing Then
      Throw New InvalidOperationException("Eine Sicht kann erst abgerufen werden, wenn die Version der Versionsliste hinzugefügt wurde!")
    End If

    Dim viewVersion As DBVersion
    ' The three global switches are saved here and restored in the inner Finally, so callers that
    ' had already turned them on keep them on.
    Dim logSoll As Boolean = DBDefinitionFile.NoRunChangedEvent
    Dim noStrongVersionCheck As Boolean = DBVersions.DisableStrongVersionCheck
    Dim noAcceptChangesEvent As Boolean = EditableObjectExtended.NoRaiseAcceptChangesCommitted

    ' Alle Ereignisse werden während des Copierens deaktiviert
    DBDefinitionFile.NoRunChangedEvent = True
    DBVersions.DisableStrongVersionCheck = True
    EditableObjectExtended.NoRaiseAcceptChangesCommitted = True
    Try
    ' The clone carries this version's own tables and methods, which therefore win over anything
    ' copied from older versions.
    viewVersion = DirectCast(Clone(), DBVersion)
    viewVersion.SetDBDefinition(DBDefinitionFile)
    viewVersion._isView = True

    Dim deletedTables As New List(Of Table)
    ' Only lower-numbered versions are merged, newest first. For version 103 with siblings 100,
    ' 101, 102 and 105, the order is 102, 101, 100, and 105 is ignored.
    Dim versions As List(Of DBVersion) = DBDefinitionFile.Versions.Where(Function(item As DBVersion) item.Number < viewVersion.Number) _
                                                                  .OrderByDescending(Function(ver2 As DBVersion) ver2.Number) _
                                                                  .Select(Function(ver3 As DBVersion) ver3) _
                                                                  .ToList()

    ' Zuerst alle Tabellen ermitteln, die in einer späteren Version gelöscht wurden
    If excludeDeletedTables Then
      ' The first pass collects deleted tables from all predecessors before any copying starts, so
      ' a table deleted in any older version is excluded from every version.
      For Each ver As DBVersion In versions
        For Each tbl As Table In ver.Tables
          If tbl.Deleted AndAlso deletedTables.IndexOf(tbl) < 0 Then
            deletedTables.Add(tbl)
          End If
        Next
      Next
    End If
    ' Dann alle anderen verarbeiten
    For Each ver As DBVersion In versions
      For Each tbl As Table In ver.Tables
        If deletedTables.IndexOf(tbl) < 0 Then
          ' Tables are matched by Id, so the first version in the descending order that holds a
          ' table supplies its copy, and older versions only add columns through MergeColumns.
          Dim t As Table = viewVersion.Tables.ItemById(tbl.Id)

          If t Is Nothing Then
            t = viewVersion.Tables.CopyTableAndAdd(tbl)
          End If
          t.MergeColumns(tbl)
        End If
      Next

      For Each mthd As Method In ver.Methods
        ' A method is added only if its Id is not present yet, so the version itself and then the
        ' newest predecessor take precedence.
        If viewVersion.Methods.ItemById(mthd.Id) Is Nothing Then
          viewVersion.Methods.Add(mthd)
        End If
      Next
    Next

    ' AcceptChanges clears the change state of the view so it does not appear as an edited object.
    viewVersion.AcceptChanges()
    ' Registers the finished view with the definition, which sorts it alongside its tables; this
    ' happens while events are still suppressed.
    DBDefinitionFile.AddSorting(viewVersion)

    Finally
    DBDefinitionFile.NoRunChangedEvent = logSoll
    DBVersions.DisableStrongVersionCheck = noStrongVersionCheck
    EditableObjectExtended.NoRaiseAcceptChangesCommitted = noAcceptChangesEvent
    End Try

    Return viewVersion
    Finally
    ' The outer Finally resets the re-entry guard even when one of the checks above throws.
    loadingView = False
    End Try
  End Function

  Protected Overrides Function Validating() As Boolean
    Dim isValid As Boolean = True

    ' Views skip validation because their number and index duplicate those of the stored version
    ' they were built from.
    If IsView Then
      Return isValid
    End If

    If Number < 100 Then
      isValid = False
      MyBase.SetColumnError("Die Nummer muss mindestens dreistellig sein!", "Number")
    End If
    If DBDefinitionFile IsNot Nothing Then
      ' The version's own Index is excluded, so it does not clash with itself; any other version
      ' with the same number makes this one invalid.
      If DBDefinitionFile.Versions.Exists(Number, Me.Index) Then
        isValid = False
        MyBase.SetColumnError("Die Nummer """ & Number.ToString(System.Globalization.CultureInfo.CurrentCulture) & """ wird bereits verwendet!", "Number")
      End If
    End If

    Return isValid
  End Function

  Protected Overrides Sub OnHasChangesChanged(ByVal hasChanges As Boolean)
    If hasChanges Then
      ' While events are suppressed, the stamping is skipped and the base notification is not
      ' raised either.
      If DBDefinitionFile.NoRunChangedEvent Then
        Exit Sub
      End If
      ' A change stamps the current Windows user name and local time into EditedBy and Modified.
      EditedBy = Environment.UserName
      Modified = DateTime.Now
    End If

    MyBase.OnHasChangesChanged(hasChanges)
  End Sub

  Private Sub Tables_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
    Select Case e.ListChangedType
      ' Only additions and removals clear the cache; an item change inside a table leaves the
      ' cached view as it is.
      Case ListChangedType.ItemAdded, ListChangedType.ItemDeleted
        ' Die View entsprechend reset, damit sie neu geholt wird.
        If Not IsView Then
          SetRelObject(Of DBVersion)("View", Nothing)
        End If
    End Select
  End Sub

  Public Overrides Function Equals(ByVal obj As Object) As Boolean
    ' Objects of a derived type never equal a DBVersion, because the exact runtime types must
    ' match.
    If obj Is Nothing OrElse Not Me.GetType.Equals(obj.GetType) Then
      Return False
    Else
      Dim ver As DBVersion

      ver = DirectCast(obj, DBVersion)
      ' A view and the stored version with the same number are different, e.g. version 103 and its
      ' view are not equal.
      If ver.IsView <> IsView Then
        Return False
      ElseIf ver.Number <> Number Then
        Return False
      Else
        Return True
      End If
    End If
  End Function

  Public Overrides Function GetHashCode() As Integer
    ' Combines exactly the two fields Equals compares, so equal versions produce equal hash codes.
    Return Number.GetHashCode + IsView.GetHashCode
  End Function

  ''' <summary>
  ''' Nothing sorts before any instance, and two Nothings compare as equal; otherwise only Number
  ''' decides, so IsView is ignored here.
  ''' </summary>
  Public Shared Shadows Function Compare(ByVal a As DBVersion, ByVal b As DBVersion) As Integer
    If a Is Nothing Then
      If b Is Nothing Then
        Return 0
      Else
        Return -1
      End If
    Else
      If b Is Nothing Then
        Return 1
      Else
        Return a.Number.CompareTo(b.Number)
      End If
    End If
  End Function

  Public Shared Operator =(ByVal objA As DBVersion, ByVal objB As DBVersion) As Boolean
    ' A Nothing left operand always yields False, even when the right operand is Nothing too.
    If objA Is Nothing Then
      Return False
    Else
      Return objA.Equals(objB)
    End If
  End Operator

  Public Shared Operator <>(ByVal objA As DBVersion, ByVal objB As DBVersion) As Boolean
    If objA Is Nothing Then
      ' Two Nothings compare as not different, and Nothing against an instance is different.
      Return objB IsNot Nothing
    Else
      Return Not objA.Equals(objB)
    End If
  End Operator

  Public Shared Operator <(ByVal objA As DBVersion, ByVal objB As DBVersion) As Boolean
    ' The null checks come first, so Nothing counts as smaller than anything, including another
    ' Nothing.
    If objA Is Nothing Then
      Return True
    End If
    If objB Is Nothing Then
      Return False
    End If

    If objA.CompareTo(objB) < 0 Then
      Return True
    Else
      Return False
    End If
  End Operator

  Public Shared Operator >(ByVal objA As DBVersion, ByVal objB As DBVersion) As Boolean
    ' The right operand is checked first, so Nothing on the right always makes the result True.
    If objB Is Nothing Then
      Return True
    End If
    If objA Is Nothing Then
      Return False
    End If

    If objA.CompareTo(objB) > 0 Then
      Return True
    Else
      Return False
    End If
  End Operator

  Public Function CompareTo(ByVal other As DBVersion) As Integer Implements IComparable(Of DBVersion).CompareTo
    ' Delegates to the shared Compare, so List.Sort and the comparison operators order versions in
    ' the same way.
    Return Compare(Me, other)
  End Function

  ''' <summary>
  ''' Erzeugt den clone der Version.
  ''' </summary>
  Public Shadows Function Clone() As Object Implements System.ICloneable.Clone
    Dim DBVersion As DBVersion
    ' Requires DBDefinitionFile to be set, because the current event flag is read from it and the
    ' flag is raised during the copy.
    Dim logSoll As Boolean = DBDefinitionFile.NoRunChangedEvent

    DBDefinitionFile.NoRunChangedEvent = True
    Using strm As New MemoryStream()
      ' A full XmlSerializer round trip produces a deep copy of everything marked for
      ' serialization; properties marked XmlIgnore, such as the cached View and IsView, are not
      ' copied.
      Dim writer As XmlWriter = XmlWriter.Create(strm, DBDefinitionFile.GetXmlWriterSettings)
      Dim xs As New XmlSerializer(GetType(DBVersion))

      xs.Serialize(writer, Me)

      ' The stream is rewound so the deserializer reads the XML that was just written.
      strm.Seek(0, SeekOrigin.Begin)
      Dim xmlr As New XmlTextReader(strm)

      DBVersion = DirectCast(xs.Deserialize(xmlr), DBVersion)
    End Using
    ' The definition link is not part of the XML, so it has to be set again on the copy.
    DBVersion.SetDBDefinition(Me.DBDefinitionFile)
    ' The freshly deserialized copy is marked unchanged before change events are turned back on.
    DBVersion.AcceptChanges()

    DBDefinitionFile.NoRunChangedEvent = logSoll

    Return DBVersion
  End Function

End Class

''' <summary>
''' Eine Collection der Daten-bank-versionen. 
''' </summary>
<Serializable()> _
<System.Xml.Serialization.XmlTypeAttribute()> _
Public Class DBVersions
  Inherits BaseObjects(Of DBVersion)

  <NonSerialized()> _
  Private _dbDefinition As DBDefinitionFile

  ''' <summary>
  ''' Shared by all collections in the process; GetView switches it on temporarily and restores the
  ''' previous value afterwards.
  ''' </summary>
  Private Shared _disableStrongVersionCheck As Boolean = False

  Friend Sub New(ByVal dbDefinition As DBDefinitionFile)
    If dbDefinition Is Nothing Then
      Throw New ArgumentException(ResMngr.Get("ExceptionNullReference"), "dbDefinition")
    End If
    _dbDefinition = dbDefinition
  End Sub

  Public Overloads ReadOnly Property ItemByNumber(ByVal number As Integer) As DBVersion
    Get
      ' Performs a linear search by Number and returns Nothing when no version has that number.
      Return Find(number)
    End Get
  End Property

  <XmlIgnoreAttribute()> _
  Friend Shared Property DisableStrongVersionCheck() As Boolean
    Get
      Return _disableStrongVersionCheck
    End Get
    Set(ByVal value As Boolean)
      _disableStrongVersionCheck = value
    End Set
  End Property

  ''' <summary>
  ''' A version equal to an existing one, meaning the same Number and the same IsView, is silently
  ''' ignored instead of added.
  ''' </summary>
  Public Overloads Sub Add(ByVal version As DBVersion)
    If version Is Nothing Then
      Throw New ArgumentException(ResMngr.Get("ExceptionNullReference"), "version")
    End If

    If Not Exists(version) Then
      MyBase.Add(version)
    End If
  End Sub

  Public Overloads Function [Find](ByVal number As Integer) As DBVersion
    ' Returns the first match in list order, so if numbers were ever duplicated, later entries are
    ' not reached.
    For Each item As DBVersion In Me
      If item.Number = number Then
        Return item
      End If
    Next

    Return Nothing
  End Function

  Private Function GetNextNumber() As Integer
    ' An empty list starts at 100, the lowest valid number; otherwise the maximum plus one is
    ' used, e.g. 100 and 105 give 106.
    If Count <= 0 Then
      Return 100
    Else
      Return Me.Max(Function(itm As DBVersion) itm.Number) + 1
    End If
  End Function

  Private Function Exists(ByVal version As DBVersion) As Boolean
    For Each item As DBVersion In Me
      ' Uses the overloaded = operator, and therefore Equals, rather than reference identity.
      If item = version Then
        Return True
      End If
    Next
    Return False
  End Function

  Friend Function Exists(ByVal number As Integer, ByVal excludeIndex As Integer) As Boolean
    For Each item As DBVersion In Me
      ' The entry at excludeIndex is skipped so that a version being validated does not match
      ' itself.
      If item.Number = number And item.Index <> excludeIndex Then
        Return True
      End If
    Next
    Return False
  End Function

  ''' <summary>
  ''' Aktualisiert den Verweis auf die DBDefinition.
  ''' </summary>
  Friend Sub SetDBDefinition(ByVal dbDefinition As DBDefinitionFile)
    If dbDefinition Is Nothing Then
      Throw New ArgumentNullException("dbDefinition")
    End If

    ' The new definition is stored and also passed on to every version already in the list,
    ' keeping their links in step.
    _dbDefinition = dbDefinition

    For Each itm As DBVersion In Me
      itm.SetDBDefinition(_dbDefinition)
    Next
  End Sub

  Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DBVersion)
    If item IsNot Nothing Then
      ' Every inserted version is linked to this collection's definition, which GetView and
      ' Validating rely on.
      item.SetDBDefinition(_dbDefinition)

      ' Unset or non-positive numbers are replaced by the next free number, e.g. inserting a new
      ' version into 100 and 101 gives it 102.
      If item.Number <= 0 Then
        item.Number = GetNextNumber()
      End If
    End If
    MyBase.InsertItem(index, item)
  End Sub

End Class
