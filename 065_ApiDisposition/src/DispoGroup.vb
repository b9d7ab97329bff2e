' Maps rows of tblDispoGroups to DispoGroup objects and collects them in the DispoGroups list
' under a DispositionManager. Each group reads its columns by name, with defaults for empty
' values. It lazily creates a DispoGroupsDefs list built from the manager and the group itself.
' UserDispoGroupDef draws on that list: it returns the first definition, or adds one when none
' exists and saves it when the group had no pending edits. The collection class only forwards
' filter, sort and source-list options to Table and looks up groups by key.
Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.Tools.Input
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblDispoGroups. <caption=Dispogruppen> <grid=0> <tableuse=view>
''' </summary>
<DisplayName("Dispogruppen"), Description("Tabelle: tblDispoGroups. <caption=Dispogruppen> <grid=0> <tableuse=view>"), GridEditableAttribute(False), EntityClassMetadataAttribute(TableName:="tblDispoGroups", DataTableName:="DispoGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoGroup
    Inherits DataRowObject(Of DispositionManager)

#Region "Database Fields"

    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True), Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

    ''' <summary>
    ''' Marked Required and Mandatory with a maximum length of 50; ToString shows this name.
    ''' </summary>
    <DisplayName("Gruppenname"), Description("Feld: Groupname. name of the group <caption=Gruppenname> <fielduse=mand> <prompt=Bezeichnung der Gruppe> <sort=2>")>
    <Display(Name:="Gruppenname", Description:="name of the group", ShortName:="Gruppenname", Prompt:="Bezeichnung der Gruppe", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="Groupname", Usage:=Usage.Mandatory, MaxLength:=50)>
    <Editable(True), Required, Browsable(True)>
    Public Property Groupname As String
        Get
            ' Passes "" as the default argument instead of Nothing.
            Return GetRowValue(Of String)(NameOf(Groupname), "")
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(Groupname), value)
        End Set
    End Property

    <DisplayName("GroupNotes"), Description("Feld: GroupNotes. <caption=> <fielduse=edit> <prompt=Notizen zur Gruppe> <nosearch> <nofilter> <sort=3>")>
    <Display(Prompt:="Notizen zur Gruppe", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="GroupNotes", Usage:=Usage.Edit, MaxLength:=2000, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property GroupNotes As String
        Get
            Return GetRowValue(Of String)(NameOf(GroupNotes))
        End Get
        Set(value As String)
            SetRowValue(Of String)(NameOf(GroupNotes), value)
        End Set
    End Property

    <DisplayName("Internal code"), Description("Feld: InternalGroupCode. code internally used in the app <caption=Internal code> <fielduse=mand> <prompt=Interner Code> <nosearch> <nofilter> <sort=4>")>
    <Display(Name:="Internal code", Description:="code internally used in the app", ShortName:="Internal code", Prompt:="Interner Code", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="InternalGroupCode", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Required, Browsable(True)>
    Public Property InternalGroupCode As System.Int32
        Get
            ' The default argument is 0.
            Return GetRowValue(Of System.Int32)(NameOf(InternalGroupCode), 0)
        End Get
        Set(value As System.Int32)
            SetRowValue(Of System.Int32)(NameOf(InternalGroupCode), value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=6>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Passes 1 January 1900 at midnight as the default argument, so this non-nullable
            ' DateTime property still returns a date.
            Return GetRowValue(Of DateTime)(NameOf(DateEdited), New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=7>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only on the object, with "sys" passed as the default argument.
            Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property

#End Region 'Database Fields

#Region "Realtionships"

    ''' <summary>
    ''' Same obsolete alias for Manager as on the other entity and list classes.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As DispoGroup
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Hidden from grids; the property exposes the definitions list built for this group.
    ''' </summary>
    <DisplayName("Dispo Group definition like type, colors, etc."), Browsable(False)>
    Public ReadOnly Property DispoGroupsDefs As DispoGroupsDefs
        Get
            ' Created once with the manager and this group, then cached as a related object.
            ' Unlike UserDispoGroupDef, this getter does not check Manager.
            If GetRelObject(Of DispoGroupsDefs)(NameOf(DispoGroupsDefs)) Is Nothing Then
                SetRelObject(NameOf(DispoGroupsDefs), New DispoGroupsDefs(Manager, Me))
            End If
            Return GetRelObject(Of DispoGroupsDefs)(NameOf(DispoGroupsDefs))
        End Get
    End Property

    ''' <summary>
    ''' Returns the group's definition and creates one when none exists, so reading this property
    ''' can add a row and save it.
    ''' </summary>
    Public ReadOnly Property UserDispoGroupDef As DispoGroupsDef
        Get
            ' Without a manager the property returns Nothing and leaves the definitions list
            ' untouched.
            If Manager Is Nothing Then Return Nothing
            If GetRelObject(Of DispoGroupsDef)(NameOf(UserDispoGroupDef)) Is Nothing Then
                ' The first entry in DispoGroupsDefs becomes the cached definition.
                SetRelObject(NameOf(UserDispoGroupDef), DispoGroupsDefs.FirstOrDefault)
                If GetRelObject(Of DispoGroupsDef)(NameOf(UserDispoGroupDef)) Is Nothing Then
                    ' Notes whether the group had unsaved edits before the new definition is
                    ' added, since AddNew may change that state.
                    Dim hadChanges As Boolean = HasChanges
                    ' No existing definition, so a new one is added to the group's list and
                    ' cached.
                    SetRelObject(NameOf(UserDispoGroupDef), DispoGroupsDefs.AddNew)
                    ' Saves only when the group had no pending edits beforehand, so this getter
                    ' does not also commit changes the caller made earlier. If edits were pending,
                    ' the new definition stays unsaved along with them.
                    If Not hadChanges Then Save(False)
                End If
            End If
            Return GetRelObject(Of DispoGroupsDef)(NameOf(UserDispoGroupDef))
        End Get
    End Property

#End Region 'Realtionships

#Region "Create and Destroy"

    Public Sub New()
    End Sub

#End Region 'Create and Destroy

#Region "Methods and functions"

    Public Overrides Function ToString() As String
        ' Shows the group name, which is "" rather than Nothing when the column is empty.
        Return Groupname
    End Function

    ''' <summary>
    ''' These overrides accept every group and report success for reference-data delete and save
    ''' without further work.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean

        Return True

    End Function

    Protected Overrides Function SaveReferenceData() As Boolean

        Return True

    End Function

#End Region 'Methods and functions

End Class

''' <summary>
''' Tabelle: tblDispoGroups. <caption=Dispogruppen> <grid=0> <tableuse=view>
''' </summary>
<DisplayName("Dispogruppen"), Description("Tabelle: tblDispoGroups. <caption=Dispogruppen> <grid=0> <tableuse=view>"), GridEditableAttribute(False), EntityClassMetadataAttribute(TableName:="tblDispoGroups", DataTableName:="DispoGroups", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoGroups
    Inherits Table(Of DispoGroup, DispositionManager)

#Region "Database Fields"
#End Region 'Database Fields

#Region "Realtionships"

    ''' <summary>
    ''' Returns Manager; the Obsolete attribute steers callers to the Manager property.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

#End Region 'Realtionships

#Region "Create and Destroy"

    ''' <summary>
    ''' Unlike the detail and document lists, DispoGroups has no parent-bound constructor and no
    ''' InsertItemCore override, so new groups get no key stamped on insert.
    ''' </summary>
    Friend Sub New(dispoManager As DispositionManager)
        MyBase.New(dispoManager)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, noLoadData As Boolean)
        MyBase.New(dispoManager, noLoadData)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, filterExpression As String, sort As String)
        MyBase.New(dispoManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, filterExpression As String)
        MyBase.New(dispoManager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' getList supplies the items and sourceList is passed on with them; both go to the Table base
    ''' class unchanged.
    ''' </summary>
    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoGroup)), sort As String, sourceList As DispoGroups)
        MyBase.New(dispoManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoGroup)), sourceList As DispoGroups)
        MyBase.New(dispoManager, getList, "", sourceList)
    End Sub

#End Region 'Create and Destroy

#Region "Methods and functions"

    ''' <summary>
    ''' Scans the loaded groups for a matching Key; an empty list or no match yields Nothing.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DispoGroup
        If Count <= 0 Then
            Return Nothing
        Else
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
        End If
    End Function

#End Region 'Methods and functions

End Class
