' Maps rows of tblDispoDocDetail to DispoDocDetail objects and gathers them in the DispoDocDetails
' list, both tied to a DispositionManager through the inherited Manager property. Column values
' are read and written by name through GetRowValue and SetRowValue. The parent DispoDoc is looked
' up on first read from the manager's DispoDocs list and then cached as a related object. A list
' built for one parent document filters rows on that document's key and writes the same key onto
' every item inserted through it, so new details are filed under that document.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblDispoDocDetail. Table for Details for Dispo orders
''' </summary>
<DisplayName(""), Description("Tabelle: tblDispoDocDetail. Table for Details for Dispo orders"), GridEditableAttribute(False), EntityClassMetadataAttribute(TableName:="tblDispoDocDetail", DataTableName:="DispoDocDetail", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoDocDetail
    Inherits DataRowObject(Of DispositionManager)

#Region "Database Fields"

    <DisplayName("Key"), Description("Feld: Key. <sort=1>")>
    <Display(Order:=1, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="Key", Usage:=Usage.None, IsPrimaryKey:=True)>
    <Editable(True), Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

    ''' <summary>
    ''' The raw foreign key is hidden from grids and filters; the DispoDoc relation below is mapped
    ''' to the same DispoDocKey column with display order 2, so the related document is shown in the
    ''' key's place.
    ''' </summary>
    <DisplayName("DispoDocKey"), Description("Feld: DispoDocKey. <sort=2>")>
    <Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadataAttribute(FieldName:="DispoDocKey", Usage:=Usage.None, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoDoc", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property DispoDocKey As Guid?
        Get
            Return GetRowValue(Of Guid?)(NameOf(DispoDocKey))
        End Get
        Set(value As Guid?)
            ' Besides the column name, the DispoDoc relation name is passed as a third argument;
            ' it is the only relation in this class built on this key.
            SetRowValue(Of Guid?)(NameOf(DispoDocKey), value, NameOf(DispoDoc))
        End Set
    End Property

    <DisplayName("DatenEdited"), Description("Feld: DatenEdited. <sort=4>")>
    <Display(Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DatenEdited", Usage:=Usage.None)>
    <Editable(True), Browsable(True)>
    Public Property DatenEdited As DateTime?
        Get
            Return GetRowValue(Of DateTime?)(NameOf(DatenEdited))
        End Get
        Set(value As DateTime?)
            SetRowValue(Of DateTime?)(NameOf(DatenEdited), value)
        End Set
    End Property

    <DisplayName("UserEdited"), Description("Feld: UserEdited. <sort=5>")>
    <Display(Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="UserEdited", Usage:=Usage.None, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' The default argument is "sys", and ToString returns this value.
            Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property

#End Region 'Database Fields

#Region "Realtionships"

    ''' <summary>
    ''' Kept as an alias that returns Manager; the Obsolete attribute makes the compiler warn
    ''' callers to use Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

    <DisplayName("DispoDocKey"), Description("Feld: DispoDocKey. <sort=2>")>
    <Display(Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadataAttribute(FieldName:="DispoDocKey", Usage:=Usage.None, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoDoc", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property DispoDoc As DispoDoc
        Get
            ' The parent is resolved lazily and cached through GetRelObject and SetRelObject, so
            ' the lookup runs only while the cache is empty.
            If GetRelObject(Of DispoDoc)(NameOf(DispoDoc)) Is Nothing Then
                ' Without a manager there is no DispoDocs list to search, so the result is Nothing
                ' and nothing is cached.
                If Manager Is Nothing Then Return Nothing
                ' Searches the manager's DispoDocs on the "Key" column for DispoDocKey; if
                ' FindItem returns Nothing, the cache stays empty and the next read searches
                ' again.
                SetRelObject(NameOf(DispoDoc), Manager.DispoDocs.FindItem("Key", DispoDocKey))
            End If
            Return GetRelObject(Of DispoDoc)(NameOf(DispoDoc))
        End Get
    End Property

    ''' <summary>
    ''' Exposes the row object itself as a bindable read-only property.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As DispoDocDetail
        Get
            Return Me
        End Get
    End Property

#End Region 'Realtionships

#Region "Create and Destroy"

    Public Sub New()
    End Sub

#End Region 'Create and Destroy

#Region "Methods and functions"

    Public Overrides Function ToString() As String
        ' A detail displays as the name of the user who last edited it.
        Return UserEdited
    End Function

    ''' <summary>
    ''' These three overrides do no checks and no extra work: validation always passes, and deleting
    ''' or saving reference data always reports success.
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
''' Tabelle: tblDispoDocDetail. Table for Details for Dispo orders
''' </summary>
<DisplayName(""), Description("Tabelle: tblDispoDocDetail. Table for Details for Dispo orders"), GridEditableAttribute(False), EntityClassMetadataAttribute(TableName:="tblDispoDocDetail", DataTableName:="DispoDocDetail", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoDocDetails
    Inherits Table(Of DispoDocDetail, DispositionManager)

#Region "Database Fields"
#End Region 'Database Fields

#Region "Realtionships"

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

    Friend ReadOnly Property DispoDoc As DispoDoc
        Get
            Return GetParentObj(Of DispoDoc)(NameOf(DispoDoc))
        End Get
    End Property

    Friend Sub New(dispoManager As DispositionManager, parentDoc As DispoDoc)
        ' Builds a server-side filter from the parent's Key, for example "([DispoDocKey] = '<guid
        ' in hyphenated form>')". parentDoc is dereferenced before the base constructor runs, so
        ' it must not be Nothing.
        MyBase.New(dispoManager, Nothing, "([DispoDocKey] = '" & parentDoc.Key.ToString & "')", "")
        ' Records the parent so that InsertItemCore can stamp its key onto new items; the other
        ' constructors leave it unset.
        SetParentObj(Of DispoDoc)(NameOf(DispoDoc), parentDoc)
    End Sub

#End Region 'Realtionships

#Region "Create and Destroy"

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

    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoDocDetail)), sort As String, sourceList As DispoDocDetails)
        MyBase.New(dispoManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(dispoManager As DispositionManager, getList As Func(Of IEnumerable(Of DispoDocDetail)), sourceList As DispoDocDetails)
        MyBase.New(dispoManager, getList, "", sourceList)
    End Sub

#End Region 'Create and Destroy

#Region "Methods and functions"

    ''' <summary>
    ''' A linear search over the loaded items, not a database query. An empty list returns Nothing
    ''' without enumerating.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DispoDocDetail
        If Count <= 0 Then
            Return Nothing
        Else
            ' Object.Equals compares the boxed Guid values by value; the first match is returned,
            ' or Nothing when no item has that key.
            Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
        End If
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, newItem As DispoDocDetail)
        ' In a list built for a parent document, every inserted detail is given that document's
        ' key before the base insert. Lists without a parent leave the item's DispoDocKey
        ' unchanged.
        If newItem IsNot Nothing AndAlso DispoDoc IsNot Nothing Then newItem.DispoDocKey = DispoDoc.Key
        MyBase.InsertItemCore(index, newItem)
    End Sub

#End Region 'Methods and functions

End Class
