' Holds the invoice document parameter sets and the document sources, each as a row type or a
' collection bound to an InvoiceManager through the Table and DataRowObject base classes. A
' DocParams collection is either unfiltered or scoped to one parent row (deduction, source, type,
' addition or numbering) through a server-side filter on that parent's key. Except for numbering,
' the parent is remembered so that items inserted later get its key stamped on them. DocParams
' also keeps the default flag: the first item added to an empty collection becomes the default,
' and helpers clear or grant the flag on the others. DocSource builds its child collections
' lazily, and DocSources looks rows up by key or by source number.
Option Strict On
Option Infer On
Option Explicit On

Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Xml.Serialization
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Base


#Region "DocParams Classes"
<DisplayName("Fakturen / Dokumente Parameter"), Description("Tabelle: tblDocParams. Used as parameter set for different docs mainly also for invoicing docs with different parameter sets"), GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocParams", DataTableName:="DocParams", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocParams
    Inherits Table(Of DocParam, InvoiceManager)

    ''' <summary>
    ''' Sets all default params as invalid or no default params
    ''' </summary>
    Friend Sub OnlyOneDefaultParam(ByVal excludeKey As Guid)
        'setzt alle anderen zu default gemachten als kein default param
        Dim allDefaultParams = From itm In Me Where itm.Key <> excludeKey AndAlso itm.IsDefaultParam = True
        ' ToList takes a snapshot of the matching items before any flag is changed. The item whose
        ' key equals excludeKey keeps its flag whatever it is. Example: A and B are default and C
        ' is not; with excludeKey = B, only A is cleared, B stays default and C is untouched.
        For Each _itm In allDefaultParams.ToList
            _itm.IsDefaultParam = False
        Next
    End Sub

    ''' <summary>
    ''' Scans every item and grants item the default flag only when no item in the collection holds
    ''' it yet. It never sets the flag to False, so if another item is already default, item keeps
    ''' whatever flag it had.
    ''' </summary>
    Friend Sub ValidationDefaultParam(ByVal item As DocParam)
        'wenn in der liste der default param ist. bleibt der erste als default gemacht, die anderen werde umgewandelt
        Dim canBeDefaultParam As Boolean = True
        For Each itm In Me
            ' The loop does not stop at the first hit; any default item anywhere in the collection
            ' blocks the grant.
            If itm.IsDefaultParam = True Then canBeDefaultParam = False
        Next
        If canBeDefaultParam = True Then
            item.IsDefaultParam = canBeDefaultParam
        End If
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As DocParam)
        ' The base insert runs first, so Count already includes the new item. Count = 1 therefore
        ' means the collection was empty, and the first item inserted becomes the default. Moving
        ' the check above the insert would need Count = 0 instead.
        MyBase.InsertItem(index, item)
        If item IsNot Nothing AndAlso Me.Count = 1 Then
            item.IsDefaultParam = True
        End If
    End Sub

#Region "Constructor mehr oder weniger Filter "
    ''' <summary>
    ''' These overloads pass straight through: filterExpression and sort go to the base with no
    ''' getList delegate, and an omitted sort becomes "".
    ''' </summary>
    Friend Sub New(ByVal manager As InvoiceManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' Builds the collection from a delegate that supplies the items, together with a source list,
    ''' instead of from a filter expression.
    ''' </summary>
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As System.Func(Of IEnumerable(Of DocParam)), ByVal sort As String, ByVal sourceList As DocParams)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As System.Func(Of IEnumerable(Of DocParam)), ByVal sourceList As DocParams)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    Friend Sub New(ByVal manager As InvoiceManager, ByVal deduction As Deduction)
        ' The filter is the deduction's Guid text placed inside quotes in a bracketed equality.
        ' The parent is stored under "InvDeduction", the same name the InvDeduction property reads
        ' back, so InsertItemCore can stamp that key on new items.
        MyBase.New(manager, Nothing, "([InvDeductionKey] = '" & deduction.Key.ToString & "')", "")
        SetParentObj(Of Deduction)("InvDeduction", deduction)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal docSource As DocSource)
        ' Same pattern keyed on DocSourceKey; DocSource.DocParams creates its collection through
        ' this overload.
        MyBase.New(manager, Nothing, "([DocSourceKey] = '" & docSource.Key.ToString & "')", "")
        SetParentObj(Of DocSource)("DocSource", docSource)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal docType As DocType)
        MyBase.New(manager, Nothing, "([DocTypeKey] = '" & docType.Key.ToString & "')", "")
        SetParentObj(Of DocType)("DocType", docType)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal invAddition As InvAddition)
        MyBase.New(manager, Nothing, "([InvAdditionKey] = '" & invAddition.Key.ToString & "')", "")
        SetParentObj(Of InvAddition)("InvAddition", invAddition)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal docInvNumbering As DocInvNumbering)
        ' Matches rows whose document, account or invoice numbering key equals this numbering's
        ' key. No parent object is stored, so InsertItemCore stamps no numbering key on new items.
        MyBase.New(manager, Nothing, "(([DocNbrKey] = '" & docInvNumbering.Key.ToString & "') OR ([AccNbrKey] = '" & docInvNumbering.Key.ToString & "') OR ([InvNbrKey] = '" & docInvNumbering.Key.ToString & "'))", "")
    End Sub
#End Region

#Region "ParentProperties"
    Friend ReadOnly Property InvDeduction() As Deduction
        Get
            ' The name strings in these getters must match those passed to SetParentObj in the
            ' constructors, or the lookup will not find the parent.
            Return Me.GetParentObj(Of Deduction)("InvDeduction")
        End Get
    End Property
    Friend ReadOnly Property DocSource() As DocSource
        Get
            Return Me.GetParentObj(Of DocSource)("DocSource")
        End Get
    End Property
    Friend ReadOnly Property DocType() As DocType
        Get
            Return Me.GetParentObj(Of DocType)("DocType")
        End Get
    End Property
    Friend ReadOnly Property InvAddition() As InvAddition
        Get
            Return Me.GetParentObj(Of InvAddition)("InvAddition")
        End Get
    End Property

#End Region

#Region "Table Properties"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
      "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            ' Obsolete alias that returns the base Manager unchanged.
            Return MyBase.Manager
        End Get
    End Property

#End Region

#Region "Methods"
    Public Function ItemByPk(ByVal key As Guid) As DocParam
        ' An empty collection returns Nothing at once. Otherwise the first item with an equal key
        ' is returned, or Nothing when none matches, after a linear scan.
        If Not (Me.Count > 0) Then
            Return Nothing
        End If
        Return (From itm In Me Where itm.Key = key).FirstOrDefault
    End Function

#End Region

#Region "Custom Events"
    Protected Overrides Sub InsertItemCore(index As Integer, item As DocParam)
        ' Each constructor above stores at most one parent, so normally a single key field is
        ' overwritten here. A Nothing item skips stamping and goes straight to the base insert.
        If item IsNot Nothing Then
            If InvDeduction IsNot Nothing Then item.InvDeductionKey = InvDeduction.Key
            If DocSource IsNot Nothing Then item.DocSourceKey = DocSource.Key
            If DocType IsNot Nothing Then item.DocTypeKey = DocType.Key
            If InvAddition IsNot Nothing Then item.InvAdditionKey = InvAddition.Key
        End If

        ' Keys are stamped before the base insert, so the item already carries its parent key when
        ' the base adds it.
        MyBase.InsertItemCore(index, item)
    End Sub

#End Region

End Class
#End Region

#Region "DocSource"
<DisplayName("Dokumentquellen"), Description("Tabelle: tblDocSource. Internal table which defines the source of the documents especially the invoices like manual, from Balance, from Reinigung, mixed" & vbTab & _
 " Data's are generated by creation of database like Systemparams")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocSource", DataTableName:="DocSource", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocSource
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)

    Public Overrides Function ToString() As String
        ' Returns SourceName as stored, which is "" when unset.
        Return Me.SourceName
    End Function

    ''' <summary>
    ''' Always returns True, so this row runs no checks of its own before saving.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Both hooks return True without doing anything, so deleting or saving a source touches no
    ''' related rows here.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#Region "Navigation Properties"
    <DisplayName("Dokumente"), Browsable(False)>
    Public ReadOnly Property DocHdrs() As Api.Invoice.DocHdrs
        Get
            ' On first access a DocHdrs scoped to this source is created and cached with
            ' SetRelObject; later reads return the same cached collection.
            If Me.GetRelObject(Of DocHdrs)("DocHdrs") Is Nothing Then
                Me.SetRelObject("DocHdrs", New DocHdrs(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of DocHdrs)("DocHdrs")
        End Get
    End Property
    <DisplayName("Fakturen / Dokumente Parameter"), Browsable(False)>
    Public ReadOnly Property DocParams() As Api.Invoice.DocParams
        Get
            If Me.GetRelObject(Of DocParams)("DocParams") Is Nothing Then
                ' Uses the DocSource constructor of DocParams, which filters on DocSourceKey and
                ' stamps this source's key on items inserted later.
                Me.SetRelObject("DocParams", New DocParams(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of DocParams)("DocParams")
        End Get
    End Property
    <DisplayName("Dokumentenhistorie"), Browsable(False)>
    Public ReadOnly Property DocHdrHists() As Api.Invoice.DocHdrHists
        Get
            If Me.GetRelObject(Of DocHdrHists)("DocHdrHists") Is Nothing Then
                ' Same lazy create-and-cache pattern for the history collection.
                Me.SetRelObject("DocHdrHists", New DocHdrHists(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of DocHdrHists)("DocHdrHists")
        End Get
    End Property
#End Region

#Region "Table Properties"
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", AutoGenerateField:=False, AutoGenerateFilter:=False, Order:=1)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Browsable(False), Editable(True)>
    Public ReadOnly Property Key() As Guid
        Get
            ' The primary key is read-only here; this class has no setter for it.
            Return MyBase.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Fakturaursprungscode"), Description("Feld: SourceNbr. source from where the invoice is generated as internal number <caption=Fakturaursprungscode> <fielduse=edit> <prompt=Ursprung der Faktureirung 1 bis 99999> <sort=2>")>
    <Display(Name:="Fakturaursprungscode", ShortName:="Fakturaursprungscode", Prompt:="Ursprung der Faktureirung 1 bis 99999", Description:="source from where the invoice is generated as internal number", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=2)>
    <EntityMemberMetadata(FieldName:="SourceNbr", Usage:=Ixtelix.Data.Usage.Edit, IsUnique:=True)>
    <Browsable(True), Editable(True)>
    Public Property SourceNbr() As Integer?
        Get
            ' Nullable, and marked unique in the metadata; ItemByUk relies on that to return a
            ' single match.
            Return MyBase.GetRowValue(Of Integer?)("SourceNbr")
        End Get
        Set(ByVal value As Integer?)
            MyBase.SetRowValue(Of Integer?)("SourceNbr", value)
        End Set
    End Property

    <DisplayName("Herkunftsbeschreibung"), Description("Feld: SourceName. Name of the Spurce <caption=Herkunftsbeschreibung> <fielduse=edit> <prompt=Ursprung der Faktureirung wie ""manuell"", Balance, etc.> <sort=3>")>
    <Display(Name:="Herkunftsbeschreibung", ShortName:="Herkunftsbeschreibung", Prompt:="Ursprung der Faktureirung wie ""manuell"", Balance, etc.", Description:="Name of the Spurce", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=3)>
    <EntityMemberMetadata(FieldName:="SourceName", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    <Browsable(True), Editable(True)>
    Public Property SourceName() As String
        Get
            ' The metadata limits the name to 25 characters; the setter itself does not check the
            ' length.
            Return MyBase.GetRowValue(Of String)("SourceName")
        End Get
        Set(ByVal value As String)
            MyBase.SetRowValue(Of String)("SourceName", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=4>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=4)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Browsable(True), Editable(False)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' #1/1/1900# is passed along with the field name on this read.
            Return MyBase.GetRowValue(Of Date)("DateEdited", #1/1/1900#)
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=5>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", AutoGenerateField:=True, AutoGenerateFilter:=True, Order:=5)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Browsable(True), Editable(False)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' "sys" is passed along with the field name here, in the same way.
            Return MyBase.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
      "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As DocSource
        Get
            ' Returns the same instance, so the whole row object can be reached through a property
            ' path.
            Return Me
        End Get
    End Property
#End Region

End Class
#End Region

#Region "DocSources"
''' <summary>
''' Carries the same table metadata as DocSource, since the collection holds rows of that table.
''' </summary>
<DisplayName("Dokumentquellen"), Description("Tabelle: tblDocSource. Internal table which defines the source of the documents especially the invoices like manual, from Balance, from Reinigung, mixed" & vbTab & _
 " Data's are generated by creation of database like Systemparams")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocSource", DataTableName:="DocSource", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocSources
    Inherits Table(Of DocSource, InvoiceManager)

#Region "Constructors"
    ''' <summary>
    ''' Constructor overloads that pass straight through to the base, as in DocParams, but with no
    ''' parent-scoped variants.
    ''' </summary>
    Friend Sub New(ByVal manager As InvoiceManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As System.Func(Of IEnumerable(Of DocSource)), ByVal sort As String, ByVal sourceList As DocSources)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As System.Func(Of IEnumerable(Of DocSource)), ByVal sourceList As DocSources)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Table Properties"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
      "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

#End Region

#Region "Table Methods"
    Public Function ItemByPk(ByVal key As Guid) As DocSource
        ' An empty collection returns Nothing; otherwise the first row with an equal key is
        ' returned after a linear scan.
        If Not (Me.Count > 0) Then
            Return Nothing
        End If
        Return (From itm In Me Where itm.Key = key).FirstOrDefault
    End Function
    Public Function ItemByUk(ByVal sourceNbr As Integer?) As DocSource
        If Not (Me.Count > 0) Then
            Return Nothing
        End If
        ' The Shared Object.Equals is used instead of =, because = on two nullables gives Nothing
        ' when either side is Nothing, and the Where clause would then reject the row. With
        ' Equals, a sourceNbr of Nothing matches the first row whose SourceNbr is unset, and 5
        ' matches only a row holding 5.
        Return (From itm In Me Where Equals(itm.SourceNbr, sourceNbr)).FirstOrDefault
    End Function

#End Region

End Class
#End Region
