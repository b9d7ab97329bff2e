' DispoGroupsDef wraps one row of tblDispoGroupsDef: a key, the key of its group, a colour kept as
' text, and who last edited the row and when. It turns the colour text into a WPF brush for
' previews. It also finds its DispoGroup in the manager's DispoGroups table on first read and
' keeps that object for later reads. DispoGroupsDefs is the table of these rows. When it is built
' for one parent group, it filters the rows to that group's key and gives that key to every item
' inserted into it.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Media
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools.TypeConversion
Imports Gallanix.Dal

<DisplayName("Dispo Group definition like type, colors, etc.")>
<Description("Tabelle: tblDispoGroupsDef. <caption=Dispo Group definition like type, colors, etc.> <grid=0> <tableuse=edit>")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoGroupsDef", DataTableName:="DispoGroupsDef", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoGroupsDef
    Inherits DataRowObject(Of DispositionManager)
#Region "Properties"
    ' Custom properties go here
    Public ReadOnly Property GroupColorPreviewBrush As SolidColorBrush
        Get
            ' GroupColor holds a signed 32-bit ARGB value as decimal text, and CInt throws on text
            ' that is not a number. For example, "-65536" is 0xFFFF0000, which gives A=255, R=255,
            ' G=0, B=0, an opaque red. "16711680" is 0x00FF0000, which has alpha 0 and draws
            ' nothing.
            If Not String.IsNullOrWhiteSpace(GroupColor) Then
                Dim drawingColor As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(GroupColor))
                ' The System.Drawing colour is copied channel by channel into a
                ' System.Windows.Media colour, because the brush needs the WPF type. Each read
                ' builds a new brush.
                Return New SolidColorBrush() With {.Color = System.Windows.Media.Color.FromArgb(drawingColor.A, drawingColor.R, drawingColor.G, drawingColor.B)}
            Else
                ' Empty or whitespace colour text gives no brush, so a bound preview stays blank.
                Return Nothing
            End If
        End Get
    End Property

#End Region
#Region "Overrides"
    ''' <summary>
    ''' GroupColorPreviewBrush is computed from GroupColor and has no row value of its own. Raising
    ''' a change for it together with GroupColor makes bindings read the brush again; the brush
    ''' notice goes out before the GroupColor one.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(GroupColor)
                MyBase.OnPropertyChanged(NameOf(GroupColorPreviewBrush))
        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub
    ''' <summary>
    ''' This returns the raw colour text, not the group name, and is "" when unset.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.GroupColor
    End Function
    ''' <summary>
    ''' Returning True lets every row pass this check; the only rules are those given by the
    ''' attributes.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    Protected Overrides Function DeleteReferenceData() As Boolean
        ' nothing to do ???
        Return True
    End Function
    Protected Overrides Function SaveReferenceData() As Boolean
        ' nothing to do ???
        Return True
    End Function
#End Region
#Region "Columns"
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoFilter:=True, NoSearch:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Key has no setter here, so the primary key can only be read through this class.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property
    <DisplayName("Gruppenname")>
    <Description("Feld: DispoGroupKey. name of the group <caption=Gruppenname> <fielduse=mand> <prompt=Bezeichnung der Gruppe> <sort=2>")>
    <Display(Name:="Gruppenname", Description:="name of the group", ShortName:="Gruppenname", AutoGenerateField:=False, AutoGenerateFilter:=False, Prompt:="Bezeichnung der Gruppe")>
    <EntityMemberMetadata(FieldName:="DispoGroupKey", Usage:=Usage.Mandatory, NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoGroups", PkFieldName:="Key")>
    <Editable(False)>
    <[Required]>
    <Browsable(False)>
    Public Property DispoGroupKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("DispoGroupKey")
        End Get
        Set(value As Guid?)
            ' The third argument names the DispoGroup relation, which is looked up from this key.
            SetRowValue(Of Guid?)("DispoGroupKey", value, NameOf(DispoGroup))
        End Set
    End Property
    <DisplayName("Gruppenname")>
    <Description("Feld: DispoGroupKey. name of the group <caption=Gruppenname> <fielduse=mand> <prompt=Bezeichnung der Gruppe> <sort=2>")>
    <Display(Name:="Gruppenname", Description:="name of the group", ShortName:="Gruppenname", AutoGenerateField:=True, AutoGenerateFilter:=True, Prompt:="Bezeichnung der Gruppe", Order:=2)>
    <EntityMemberMetadata(FieldName:="DispoGroupKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoGroups", PkFieldName:="Key")>
    <Editable(True)>
    <[Required]>
    <Browsable(True)>
    Public ReadOnly Property DispoGroup As DispoGroup
        Get
            ' The group is looked up only while nothing is cached. The search is for the item in
            ' Manager.DispoGroups whose Key equals DispoGroupKey, and the result is stored with
            ' SetRelObject and read back below.
            If GetRelObject(Of DispoGroup)(NameOf(DispoGroup)) Is Nothing Then
                ' Without a manager there is no table to search, so Nothing is returned and
                ' nothing is cached.
                If Manager Is Nothing Then Return Nothing
                SetRelObject(NameOf(DispoGroup), Manager.DispoGroups.FindItem(NameOf(DispoGroup.Key), DispoGroupKey))
            End If
            Return GetRelObject(Of DispoGroup)(NameOf(DispoGroup))
        End Get
    End Property
    <DisplayName("Gruppenfarbe")>
    <Description("Feld: GroupColor. <caption=Gruppenfarbe> <fielduse=edit> <prompt=Farbe der Gruppe> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Gruppenfarbe", ShortName:="Gruppenfarbe", AutoGenerateField:=True, AutoGenerateFilter:=False, Prompt:="Farbe der Gruppe", Order:=3)>
    <EntityMemberMetadata(FieldName:="GroupColor", Usage:=Usage.Edit, MaxLength:=2000, NoFilter:=True, NoSearch:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property GroupColor As String
        Get
            Return GetRowValue(Of String)("GroupColor")
        End Get
        Set(value As String)
            SetRowValue(Of String)("GroupColor", value)
        End Set
    End Property
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=5>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=False, Prompt:="Aenderungsdatum", Order:=5)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, NoFilter:=True, NoSearch:=True, Format:="g")>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' A row without a value reads as 1 January 1900 and not as DateTime.MinValue.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
        End Get
    End Property
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=6>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=False, Prompt:="Erfasser", Order:=6)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoFilter:=True, NoSearch:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' A row without an editor name reads as "sys".
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property
#End Region
#Region "Relations"
#End Region
#Region "Deprecated"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            ' Same value as Manager. Because the Obsolete flag is False, callers get a compiler
            ' warning and not an error.
            Return Manager
        End Get
    End Property
#End Region
#Region "Convenience"
    ' nothing here, only for relations in base class
#End Region
#Region "Convenience"
    ' Properties to be shown in end user GUI collection editors
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As DispoGroupsDef
        Get
            ' Returns the same instance, so a binding path or editor column can show the object
            ' itself as a property value.
            Return Me
        End Get
    End Property
#End Region
End Class
''' <summary>
''' Same table metadata as DispoGroupsDef, so the collection and its rows describe the same table.
''' </summary>
<DisplayName("Dispo Group definition like type, colors, etc.")>
<Description("Tabelle: tblDispoGroupsDef. <caption=Dispo Group definition like type, colors, etc.> <grid=0> <tableuse=edit>")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoGroupsDef", DataTableName:="DispoGroupsDef", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoGroupsDefs
    Inherits Table(Of DispoGroupsDef, DispositionManager)
#Region "Constructors"
    Friend Sub New(manager As DispositionManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
        ' Nothing is passed for the item source, so rows are chosen by the filter expression and
        ' sorted by sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As DispositionManager, filterExpression As String)
        ' Same as the overload above, with an empty sort.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoGroupsDef)), sort As String, sourceList As DispoGroupsDefs)
        ' Items come from getList and not from a filter expression; sourceList is passed to the
        ' base table unchanged.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoGroupsDef)), sourceList As DispoGroupsDefs)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
    Friend Sub New(manager As DispositionManager, parentGroup As DispoGroup)
        ' The parent's key is put into the filter text. For a key
        ' 1b4e28ba-2fa1-11d2-883f-0016d3cca427 the filter is ([DispoGroupKey] =
        ' '1b4e28ba-2fa1-11d2-883f-0016d3cca427'). A parentGroup of Nothing throws here, before
        ' the base constructor runs.
        MyBase.New(manager, Nothing, $"([DispoGroupKey] = '{parentGroup.Key.ToString()}')", "")
        ' The parent is stored under the same name that the DispoGroup property and InsertItemCore
        ' read back.
        SetParentObj(NameOf(DispoGroup), parentGroup)
    End Sub
    Friend ReadOnly Property DispoGroup As DispoGroup
        Get
            ' Returns Nothing unless the collection was built with the parent-group constructor.
            Return GetParentObj(Of DispoGroup)(NameOf(DispoGroup))
        End Get
    End Property
#End Region
#Region "Properties"
    ' Custom properties go here
#End Region
#Region "Deprecated"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property
#End Region
#Region "Relations"
    ' nothing here, only for relations in base class
#End Region
#Region "Convenience"
    Public Function ItemByPk(key As Guid) As DispoGroupsDef
        ' Linear search that returns the first row whose Key equals key, or Nothing when there is
        ' no match or the table is empty.
        Return If(Count <= 0, Nothing, Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault())
    End Function
#End Region
#Region "Overrides"
    Protected Overrides Sub InsertItemCore(index As Integer, item As DispoGroupsDef)
        ' New rows in a parent-bound table take the parent's key before the base insert, so they
        ' match the table's filter. The key is set through the DispoGroupKey property, so
        ' SetRowValue handles it like any other edit. A Nothing item, or a table with no parent,
        ' is inserted unchanged.
        If item IsNot Nothing AndAlso DispoGroup IsNot Nothing Then
            item.DispoGroupKey = DispoGroup.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub
#End Region
End Class
