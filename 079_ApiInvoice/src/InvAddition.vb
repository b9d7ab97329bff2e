' Manages two lookup tables for invoicing: document types and invoice additions. Both collection
' classes pass their filter, sort or list-supplier arguments straight to the generic Table base.
' DocTypes also adds rules for which item carries the default flag. InvAddition wraps one addition
' row through GetRowValue/SetRowValue and resolves its account and tax lazily from the
' application's FinancialManager, caching them with SetRelObject. It also takes part in VAT
' conversion: toggling IsSelectedForConvertion adds or removes the row from the application's
' ItemsForVatConvertion list, and SaveVat persists it.
Imports System.Dynamic
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Financial
Imports Api.Common
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Type of documents like invoice, quote, etc. including page and printer controlling
''' </summary>
''' <remarks></remarks>
<DisplayName("Dokumententypen")>
<Description("Tabelle: tblDocType. Type of documents like invoice, quote, etc. including page and printer controlling")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocType", DataTableName:="DocType", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocTypes
    Inherits Table(Of DocType, InvoiceManager)
#Region "Methoden (10)"

    ''' <summary>
    ''' Clears IsDefaultType on every item except the one with excludeKey, and leaves that item's
    ''' own flag as it is. ToList evaluates the lazy Where once before any flag is changed, so the
    ''' loop works on a fixed snapshot. Example: A and B flagged, C not, excludeKey = C gives A and
    ''' B cleared and C unchanged.
    ''' </summary>
    Friend Sub OnlyOneDefaultParam(excludeKey As Guid)
        Dim defaults As List(Of DocType) = Me.Where(Function(itm) itm.Key <> excludeKey AndAlso itm.IsDefaultType).ToList()
        For Each item As DocType In defaults
            item.IsDefaultType = False
        Next
    End Sub

    ''' <summary>
    ''' Makes the given item the default only when no item in the collection carries the flag yet.
    ''' If any item already has it, item is left untouched.
    ''' </summary>
    Friend Sub ValidationDefaultParam(item As DocType)
        Dim noDefault As Boolean = True
        ' Scans the whole collection without stopping early; one flagged item is enough to keep
        ' noDefault False.
        For Each dt As DocType In Me
            If dt.IsDefaultType Then
                noDefault = False
            End If
        Next
        If noDefault Then
            ' At this point noDefault is always True, so this is the same as setting the flag to
            ' True.
            item.IsDefaultType = noDefault
        End If
    End Sub

    ''' <summary>
    ''' The first DocType added to an empty collection becomes the default automatically.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As DocType)
        ' The base insert runs first so that Count already includes the new item. Example: empty
        ' collection, insert gives Count = 1, so the item is flagged. A second insert gives Count
        ' = 2 and is not flagged.
        MyBase.InsertItem(index, item)
        ' A Nothing item is skipped, so no flag is set on it.
        If item IsNot Nothing AndAlso Count = 1 Then
            item.IsDefaultType = True
        End If
    End Sub

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' noLoadData is passed through unchanged; its effect lies in the base Table constructor.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        ' Passes Nothing in the list-supplier slot that the getList overloads fill, so rows come
        ' through filterExpression and sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        ' Same as the filter-and-sort overload, with an empty sort string.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of DocType)), sort As String, sourceList As DocTypes)
        ' Passes the getList supplier together with the sourceList collection to the base.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of DocType)), sourceList As DocTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Selects the document types that reference this printer definition in any of their twelve
    ''' printer columns. These are the page key and both copy keys for each of the F, L, M and S
    ''' pages.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, printerDefName As PrinterDefName)
        ' The Guid text of printerDefName.Key is quoted into every comparison and the terms are
        ' joined with OR. A match in one column is enough. No sort is given.
        MyBase.New(manager, Nothing, "(([PrintFPageKey] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintFPageCopy1Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintFPageCopy2Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintLPageCopy1Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintLPageCopy2Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintLPageKey] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintMPageCopy1Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintMPageCopy2Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintMPageKey] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintSPageCopy1Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintSPageCopy2Key] = '" & printerDefName.Key.ToString() &
                   "') OR ([PrintSPageKey] = '" & printerDefName.Key.ToString() & "'))", "")
    End Sub

    ''' <summary>
    ''' Marked obsolete as a warning only (False), so existing callers still compile.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Linear search by primary key that returns Nothing when the collection is empty or no item
    ''' matches.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DocType
        Dim result As DocType
        ' Where on an empty collection would also give Nothing; this branch only skips running the
        ' query.
        If Count <= 0 Then
            result = Nothing
        Else
            ' Object.Equals compares the two Guids by value. If keys repeat, the first match in
            ' collection order wins.
            result = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return result
    End Function

#End Region
End Class

''' <summary>
''' Table for definitons of additions to a invoice
''' </summary>
''' <remarks></remarks>
<DisplayName("Zuschläge")>
<Description("Tabelle: tblInvAddition. Table for definitons of additions to a invoice")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblInvAddition", DataTableName:="InvAddition", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class InvAdditions
    Inherits Table(Of InvAddition, InvoiceManager)
#Region "Methoden (2)"

    ''' <summary>
    ''' Thin collection of InvAddition rows. Each overload forwards to the Table base in the same
    ''' way as the DocTypes constructors.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        ' Nothing fills the list-supplier slot, so filterExpression and sort drive the rows.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of InvAddition)), sort As String, sourceList As InvAdditions)
        ' Passes the getList supplier and sourceList through to the base; the overload below only
        ' supplies an empty sort.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of InvAddition)), sourceList As InvAdditions)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Same key lookup as DocTypes.ItemByPk: Nothing for an empty collection or no match, otherwise
    ''' the first item whose Key equals key.
    ''' </summary>
    Public Function ItemByPk(key As Guid) As InvAddition
        Dim result As InvAddition
        If Count <= 0 Then
            result = Nothing
        Else
            result = Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
        End If
        Return result
    End Function

#End Region
End Class

''' <summary>
''' Table for definitons of additions to a invoice
''' </summary>
''' <remarks></remarks>
<DisplayName("Zuschläge")>
<Description("Tabelle: tblInvAddition. Table for definitons of additions to a invoice")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblInvAddition", DataTableName:="InvAddition", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class InvAddition
    Inherits DataRowObject(Of InvoiceManager)
    Implements IVatConvertion

#Region "Felder (1)"

    ''' <summary>
    ''' Selection state for VAT conversion, kept only in memory and not stored in a row field. It
    ''' changes only through the IsSelectedForConvertion setter.
    ''' </summary>
    Private _IsSelectedForConvertion As Boolean

#End Region

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Casts the resolved AddTax relation to Tax. The result is Nothing when no tax is resolved or
    ''' the object is not a Tax.
    ''' </summary>
    Public ReadOnly Property Tax As Tax
        Get
            Return TryCast(AddTax, Tax)
        End Get
    End Property

    Public ReadOnly Property AdditionText As String
        Get
            ' Picks the text field that matches the manager's current language code.
            Select Case Manager.CurrentLanguageCode
                Case "D"
                    Return AddTextD
                Case "E"
                    Return AddTextE
                Case "F"
                    Return AddTextF
                Case "I"
                    Return AddTextI
                ' Any other code falls back to German. Example: "E" returns AddTextE, "X" returns
                ' AddTextD.
                Case Else
                    Return AddTextD
            End Select
        End Get
    End Property

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            ' AdditionText is derived from these four fields, so a change to any of them also
            ' raises a change for AdditionText. That nested call passes through this method again,
            ' matches no case and reaches the base.
            Case "AddTextD", "AddTextE", "AddTextF", "AddTextI"
                OnPropertyChanged("AdditionText")
            Case "IsSelectedForConvertion"
                ' The setter only raises this name when the value really changes, so Add and
                ' Remove follow actual true/false transitions.
                If IsSelectedForConvertion Then
                    Manager.Application.ItemsForVatConvertion.Add(Me)
                Else
                    Manager.Application.ItemsForVatConvertion.Remove(Me)
                End If
        End Select
        ' The base notification for the original name is raised after any derived notifications
        ' and list updates.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

#Region "Methoden (2)"

    Public Overrides Function ToString() As String
        ' Always returns the German text, whatever the current language.
        Return AddTextD
    End Function

    Protected Overrides Function Validating() As Boolean
        ' Accepts every row without checks.
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' Reports success without handling any related data; the same holds for SaveReferenceData
        ' below.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

    Public ReadOnly Property Name As String Implements IVatConvertion.Name
        Get
            ' Combines the German text with the amount formatted to two decimals. Example:
            ' "Fracht" and 12.5 give "Fracht (12.50)". The decimal separator follows the current
            ' culture.
            Return AddTextD & " (" & AddAmt.ToString("F2") & ")"
        End Get
    End Property

    ''' <summary>
    ''' The first of four tax slots required by IVatConvertion; only this slot is backed by data.
    ''' </summary>
    Public Property Tax1 As Object Implements IVatConvertion.Tax1
        Get
            Return Tax
        End Get
        Set(value As Object)
            ' A value that is not a Tax, including Nothing, stores Guid.Empty rather than Nothing
            ' in AddTaxKey.
            Dim selectedTax As Tax = TryCast(value, Tax)
            AddTaxKey = If(selectedTax Is Nothing, Guid.Empty, selectedTax.Key)
            ' Raised explicitly because the key change itself is reported under the AddTaxKey
            ' name, not Tax1.
            OnPropertyChanged("Tax1")
        End Set
    End Property

    ''' <summary>
    ''' An addition carries only one tax, so slots 2 to 4 always read Nothing and ignore
    ''' assignments.
    ''' </summary>
    Public Property Tax2 As Object Implements IVatConvertion.Tax2
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax3 As Object Implements IVatConvertion.Tax3
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax4 As Object Implements IVatConvertion.Tax4
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property IsSelectedForConvertion As Boolean Implements IVatConvertion.IsSelectedForConvertion
        Get
            Return _IsSelectedForConvertion
        End Get
        Set(Value As Boolean)
            ' The guard keeps a repeated assignment from firing OnPropertyChanged, which would
            ' otherwise add the row to the conversion list a second time.
            If Not Object.Equals(_IsSelectedForConvertion, Value) Then
                _IsSelectedForConvertion = Value
                OnPropertyChanged("IsSelectedForConvertion")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Persists the row through the base Save, passing False.
    ''' </summary>
    Public Sub SaveVat() Implements IVatConvertion.SaveVat
        Save(False)
    End Sub

#Region "Eigenschaften (17)"

    ''' <summary>
    ''' Lazily creates the collection of document headers related to this addition and caches it
    ''' under "DocHdrs". Later reads return the same instance. DocParams and DocHdrHists below
    ''' follow the same pattern.
    ''' </summary>
    <DisplayName("Dokumente")>
    <Browsable(False)>
    Public ReadOnly Property DocHdrs As DocHdrs
        Get
            If GetRelObject(Of DocHdrs)("DocHdrs") Is Nothing Then
                ' Me is passed as the parent row of the related collection.
                SetRelObject("DocHdrs", New DocHdrs(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrs)("DocHdrs")
        End Get
    End Property

    <DisplayName("Fakturen / Dokumente Parameter")>
    <Browsable(False)>
    Public ReadOnly Property DocParams As DocParams
        Get
            If GetRelObject(Of DocParams)("DocParams") Is Nothing Then
                SetRelObject("DocParams", New DocParams(Manager, Me))
            End If
            Return GetRelObject(Of DocParams)("DocParams")
        End Get
    End Property

    <DisplayName("Dokumentenhistorie")>
    <Browsable(False)>
    Public ReadOnly Property DocHdrHists As DocHdrHists
        Get
            If GetRelObject(Of DocHdrHists)("DocHdrHists") Is Nothing Then
                SetRelObject("DocHdrHists", New DocHdrHists(Manager, Me))
            End If
            Return GetRelObject(Of DocHdrHists)("DocHdrHists")
        End Get
    End Property

#Region "Element (17)"

    ''' <summary>
    ''' Primary key, read-only here; it comes straight from the row.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Nullable row field. The metadata says 1 means percent and 0 means amount, but no code in
    ''' this class interprets it.
    ''' </summary>
    <DisplayName("Zuschlagstyp 1=%/0=Betrag")>
    <Description("Feld: AddType. Type of additions 1=% or 0=amount <caption=Zuschlagstyp 1=%/0=Betrag> <fielduse=edit> <prompt=Typ des Zuschlages> <sort=2>")>
    <Display(Name:="Zuschlagstyp 1=%/0=Betrag", Description:="Type of additions 1=% or 0=amount", ShortName:="Zuschlagstyp 1=%/0=Betrag", Prompt:="Typ des Zuschlages", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddType", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddType As Integer?
        Get
            Return GetRowValue(Of Integer?)("AddType")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("AddType", value)
        End Set
    End Property

    <DisplayName("Zuschlagsbetrag")>
    <Description("Feld: AddAmt. either % ot absolut amount <caption=Zuschlagsbetrag> <fielduse=edit> <prompt=Betrag des Zuschlages % oder Betrag> <sort=3>")>
    <Display(Name:="Zuschlagsbetrag", Description:="either % ot absolut amount", ShortName:="Zuschlagsbetrag", Prompt:="Betrag des Zuschlages % oder Betrag", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddAmt", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddAmt As Decimal
        Get
            ' Reads with 0 as the fallback value passed to GetRowValue.
            Return Me.GetRowValue(Of Decimal)("AddAmt", 0D)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("AddAmt", value)
        End Set
    End Property

    ''' <summary>
    ''' The four language texts (D, F, I, E) are plain row fields with a metadata length of 30. They
    ''' feed AdditionText, ToString and Name.
    ''' </summary>
    <DisplayName("D-Zuschlagstext")>
    <Description("Feld: AddTextD. Text for the addition german <caption=D-Zuschlagstext> <fielduse=edit> <prompt=Beschreibung des Zuschlages deutsch> <sort=4>")>
    <Display(Name:="D-Zuschlagstext", Description:="Text for the addition german", ShortName:="D-Zuschlagstext", Prompt:="Beschreibung des Zuschlages deutsch", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddTextD", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddTextD As String
        Get
            Return GetRowValue(Of String)("AddTextD")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AddTextD", value)
        End Set
    End Property

    <DisplayName("F-Zuschlagstext")>
    <Description("Feld: AddTextF. Text for the addition french <caption=F-Zuschlagstext> <fielduse=edit> <prompt=Beschreibung des Zuschlages franz> <sort=5>")>
    <Display(Name:="F-Zuschlagstext", Description:="Text for the addition french", ShortName:="F-Zuschlagstext", Prompt:="Beschreibung des Zuschlages franz", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddTextF", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddTextF As String
        Get
            Return GetRowValue(Of String)("AddTextF")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AddTextF", value)
        End Set
    End Property

    <DisplayName("I-Zuschlagstext")>
    <Description("Feld: AddTextI. Text for the addition italian <caption=I-Zuschlagstext> <fielduse=edit> <prompt=Beschreibung des Zuschlages Ital.> <sort=6>")>
    <Display(Name:="I-Zuschlagstext", Description:="Text for the addition italian", ShortName:="I-Zuschlagstext", Prompt:="Beschreibung des Zuschlages Ital.", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddTextI", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddTextI As String
        Get
            Return GetRowValue(Of String)("AddTextI")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AddTextI", value)
        End Set
    End Property

    <DisplayName("E-Zuschlagstext")>
    <Description("Feld: AddTextE. Text for the addition english <caption=E-Zuschlagstext> <fielduse=edit> <prompt=Beschreibung des Zuschlages Englisch> <sort=7>")>
    <Display(Name:="E-Zuschlagstext", Description:="Text for the addition english", ShortName:="E-Zuschlagstext", Prompt:="Beschreibung des Zuschlages Englisch", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddTextE", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddTextE As String
        Get
            Return GetRowValue(Of String)("AddTextE")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AddTextE", value)
        End Set
    End Property

    ''' <summary>
    ''' Free-text note, plain row field with a metadata length of 300.
    ''' </summary>
    <DisplayName("Bemerkungen")>
    <Description("Feld: AddNote. Note to the addition <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zum Zuschlag> <sort=8>")>
    <Display(Name:="Bemerkungen", Description:="Note to the addition", ShortName:="Bemerkungen", Prompt:="Bemerkungen zum Zuschlag", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddNote", Usage:=Usage.Edit, MaxLength:=300)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AddNote As String
        Get
            Return GetRowValue(Of String)("AddNote")
        End Get
        Set(value As String)
            SetRowValue(Of String)("AddNote", value)
        End Set
    End Property

    ''' <summary>
    ''' Hidden foreign-key field to tblAccounts; the browsable AddAcc property below shows the
    ''' resolved account.
    ''' </summary>
    <DisplayName("Konto")>
    <Description("Feld: AddAccKey. account key <caption=Konto> <fielduse=edit> <prompt=Konto für den Zuschlag> <sort=9>")>
    <Display(Name:="Konto", Description:="account key", ShortName:="Konto", Prompt:="Konto für den Zuschlag", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AddAccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AddAccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AddAccKey")
        End Get
        Set(value As Guid?)
            ' Passes "AddAcc", the name under which the account object below is cached.
            SetRowValue(Of Guid?)("AddAccKey", value, "AddAcc")
        End Set
    End Property

    ''' <summary>
    ''' Resolves the account for AddAccKey on first use and caches it.
    ''' </summary>
    <DisplayName("Konto")>
    <Description("Feld: AddAccKey. account key <caption=Konto> <fielduse=edit> <prompt=Konto für den Zuschlag> <sort=9>")>
    <Display(Name:="Konto", Description:="account key", ShortName:="Konto", Prompt:="Konto für den Zuschlag", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddAccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property AddAcc As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("AddAcc") Is Nothing Then
                ' Each link of the Manager.Application.FinancialManager chain is checked. If any
                ' link is missing, Nothing is returned and nothing is cached, so a later read
                ' tries again.
                If Manager Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application.FinancialManager Is Nothing Then
                    Return Nothing
                End If
                ' Looks the account up by its "Key" field. If FindItem finds nothing, the cache
                ' stays empty and the next read searches again.
                SetRelObject("AddAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", AddAccKey))
            End If
            Return GetRelObject(Of DataRowObject)("AddAcc")
        End Get
    End Property

    ''' <summary>
    ''' Hidden foreign-key field to tblTaxes. The Tax1 setter writes it, and AddTax resolves it.
    ''' </summary>
    <DisplayName("MwSt-Code")>
    <Description("Feld: AddTaxKey. tax key <caption=MwSt-Code> <fielduse=edit> <prompt=MwSt Code für den Zuschlag> <sort=10>")>
    <Display(Name:="MwSt-Code", Description:="tax key", ShortName:="MwSt-Code", Prompt:="MwSt Code für den Zuschlag", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AddTaxKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property AddTaxKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AddTaxKey")
        End Get
        Set(value As Guid?)
            ' Passes "AddTax", the name under which the tax object below is cached.
            SetRowValue(Of Guid?)("AddTaxKey", value, "AddTax")
        End Set
    End Property

    <DisplayName("MwSt-Code")>
    <Description("Feld: AddTaxKey. tax key <caption=MwSt-Code> <fielduse=edit> <prompt=MwSt Code für den Zuschlag> <sort=10>")>
    <Display(Name:="MwSt-Code", Description:="tax key", ShortName:="MwSt-Code", Prompt:="MwSt Code für den Zuschlag", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AddTaxKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property AddTax As DataRowObject
        Get
            ' Same lazy lookup as AddAcc, but against the Taxes collection. The Tax property and
            ' Tax1 read through this.
            If GetRelObject(Of DataRowObject)("AddTax") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application Is Nothing Then
                    Return Nothing
                End If
                If Manager.Application.FinancialManager Is Nothing Then
                    Return Nothing
                End If
                ' Finds the tax whose "Key" field equals AddTaxKey and caches it under "AddTax".
                SetRelObject("AddTax", Manager.Application.FinancialManager.Taxes.FindItem("Key", AddTaxKey))
            End If
            Return GetRelObject(Of DataRowObject)("AddTax")
        End Get
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=12>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Read-only in this class. Falls back to 1900-01-01 00:00 as the default passed to
            ' GetRowValue.
            Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=13>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only here, with "sys" as the fallback value passed to GetRowValue.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Obsolete alias for Manager; the False flag makes use a compiler warning, not an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the row object itself as a read-only property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As InvAddition
        Get
            Return Me
        End Get
    End Property

#End Region
End Class
