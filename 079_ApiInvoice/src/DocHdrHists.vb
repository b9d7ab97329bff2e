' Maps one row of the document history table to typed properties and wraps such rows in a list
' that can be scoped to a parent object. Each DocHdrHist property reads or writes its column by
' name through GetRowValue and SetRowValue, and that name matches FieldName in the property's
' metadata. The DocHdrHists constructors load rows either by filter and sort or from a delegate.
' Given a parent object, a constructor builds a key filter and stores the parent under a name, and
' InsertItemCore later reads those stored parents back to copy their keys onto new rows.
Imports Ixtelix.Data
Imports DataAnnotationsDisplay = System.ComponentModel.DataAnnotations.DisplayAttribute
Imports DataAnnotationsEditable = System.ComponentModel.DataAnnotations.EditableAttribute

Partial Public Class DocHdrHist
    Inherits DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' The display and entity metadata set caption, prompt, sort order and edit use for generated
    ''' fields. MaxLength 400 limits the stored text, which holds several addresses separated by
    ''' semicolons.
    ''' </summary>
    <DataAnnotationsDisplay(
        Name:="E-Mail Adressen",
        Description:="Rechnungsmailadressen semikolon getrennt",
        ShortName:="E-Mail Adressen",
        Prompt:="E-Mail-Adressen für Rechnungsversand semikolon getrennt",
        Order:=129,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("E-Mail Adressen")>
    <System.ComponentModel.Description("Feld: InvoiceMailAdress. Rechnungsmailadressen semikolon getrennt <caption=E-Mail Adressen> <fielduse=edit> <prompt=E-Mail-Adressen für Rechnungsversand semikolon getrennt> <sort=129>")>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="InvoiceMailAdress", MaxLength:=400)>
    <DataAnnotationsEditable(True)>
    <System.ComponentModel.Browsable(True)>
    Public Property InvoiceMailAdress() As String
        Get
            ' No fallback is passed here, unlike the Boolean and Date columns below, yet
            ' an unset address reads as "".
            Return GetRowValue(Of String)("InvoiceMailAdress")
        End Get
        Set
            ' The column name string must stay identical to FieldName in the metadata, because
            ' reads and writes find the value by this name and not through a typed column.
            SetRowValue(Of String)("InvoiceMailAdress", Value)
        End Set
    End Property

    <DataAnnotationsDisplay(
        Name:="versandt",
        Description:="true if document is mailed",
        ShortName:="versandt",
        Prompt:="Dikument ist versendet",
        Order:=130,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("versandt")>
    <System.ComponentModel.Description("Feld: InvoiceisMailed. true if document is mailed <caption=versandt> <fielduse=edit> <prompt=Dikument ist versendet> <sort=130>")>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="InvoiceisMailed")>
    <DataAnnotationsEditable(True)>
    <System.ComponentModel.Browsable(True)>
    Public Property InvoiceisMailed() As Boolean
        Get
            ' The fallback argument makes an unset value read as False.
            Return GetRowValue(Of Boolean)("InvoiceisMailed", False)
        End Get
        Set
            SetRowValue(Of Boolean)("InvoiceisMailed", Value)
        End Set
    End Property

    <DataAnnotationsDisplay(
        Name:="Verrechenbar",
        Description:="to be setteled from doctype (Verrechnen)",
        ShortName:="Verrechenbar",
        Prompt:="Ist verrechenbar",
        Order:=131,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("Verrechenbar")>
    <System.ComponentModel.Description("Feld: Settle. to be setteled from doctype (Verrechnen) <caption=Verrechenbar> <fielduse=edit> <prompt=Ist verrechenbar> <sort=131>")>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="Settle")>
    <DataAnnotationsEditable(True)>
    <System.ComponentModel.Browsable(True)>
    Public Property Settle() As Boolean
        Get
            ' Same pattern as InvoiceisMailed: False comes back when the row holds no value.
            Return GetRowValue(Of Boolean)("Settle", False)
        End Get
        Set
            SetRowValue(Of Boolean)("Settle", Value)
        End Set
    End Property

    <DataAnnotationsDisplay(
        Name:="Sammelfakturalaufnummer",
        Description:="Holds number of an invoice summary run",
        ShortName:="Sammelfakturalaufnummer",
        Prompt:="Nummer des Fakturasammellaufes",
        Order:=132,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("Sammelfakturalaufnummer")>
    <System.ComponentModel.Description("Feld: InvSummaryRunNbr. Holds number of an invoice summary run <caption=Sammelfakturalaufnummer> <fielduse=view> <prompt=Nummer des Fakturasammellaufes> <sort=132>")>
    <EntityMemberMetadata(Usage:=Usage.View, FieldName:="InvSummaryRunNbr")>
    <DataAnnotationsEditable(False)>
    <System.ComponentModel.Browsable(True)>
    Public Property InvSummaryRunNbr() As Integer?
        Get
            ' This is a nullable Integer with no fallback, so a row outside any summary run can
            ' report no number. The display metadata marks the field view-only and not editable,
            ' but the setter below still lets code assign it.
            Return GetRowValue(Of Integer?)("InvSummaryRunNbr")
        End Get
        Set
            SetRowValue(Of Integer?)("InvSummaryRunNbr", Value)
        End Set
    End Property

    <DataAnnotationsDisplay(
        Name:="Fakturatyp",
        Description:="Type of invoice",
        ShortName:="Fakturatyp",
        Prompt:="Typ der Faktura (fix definiert)",
        Order:=133,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("Fakturatyp")>
    <System.ComponentModel.Description("Feld: InvCreationType. Type of invoice <caption=Fakturatyp> <fielduse=edit> <prompt=Typ der Faktura (fix definiert)> <sort=133>")>
    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="InvCreationType")>
    <DataAnnotationsEditable(True)>
    <System.ComponentModel.Browsable(True)>
    Public Property InvCreationType() As Integer?
        Get
            ' Kept nullable, so an invoice with no type set can be told apart from any numeric
            ' type.
            Return GetRowValue(Of Integer?)("InvCreationType")
        End Get
        Set
            SetRowValue(Of Integer?)("InvCreationType", Value)
        End Set
    End Property

    <DataAnnotationsDisplay(
        Name:="Aenderungsdatum",
        ShortName:="Aenderungsdatum",
        Prompt:="Aenderungsdatum",
        Order:=135,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("Aenderungsdatum")>
    <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=135>")>
    <EntityMemberMetadata(Usage:=Usage.View, FieldName:="DateEdited")>
    <DataAnnotationsEditable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' The fallback of 1 January 1900 at midnight is returned when no edit date is stored.
            ' No setter is declared, so this class only reads the value.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DataAnnotationsDisplay(
        Name:="Erfasser",
        ShortName:="Erfasser",
        Prompt:="Erfasser",
        Order:=136,
        AutoGenerateField:=True,
        AutoGenerateFilter:=True)>
    <System.ComponentModel.DisplayName("Erfasser")>
    <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=136>")>
    <EntityMemberMetadata(Usage:=Usage.View, FieldName:="UserEdited", MaxLength:=25)>
    <DataAnnotationsEditable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Returns "sys" when no user is stored. MaxLength 25 in the metadata limits the stored
            ' name.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#Region "Manager"


    ''' <summary>
    ''' Marked Obsolete with IsError set to False, so existing callers still compile, with a
    ''' warning. It simply forwards to the base Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself() As DocHdrHist
        Get
            ' Returns the row itself, so a binding or grid that lists browsable properties can
            ' reach the whole object through one column.
            Return Me
        End Get
    End Property

#End Region

End Class

''' <summary>
''' GridEditable(False) keeps grids read-only. The class metadata hands the table name,
''' OverwriteChanges conflict handling and server-side filtering to the data layer.
''' </summary>
<System.ComponentModel.DisplayName("Dokumentenhistorie")>
<System.ComponentModel.Description("Tabelle: tblDocHdrHist. Table of Historic documents which means by every change of the type of document a copy will be preserved in this table including a history index and the date/time the history is created Table storing the header of an invoice, qoutes, delivery papers, e.g.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocHdrHist", DataTableName:="DocHdrHist", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocHdrHists
    Inherits Gallanix.Dal.Table(Of DocHdrHist, InvoiceManager)

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   noLoadData As Boolean)
        MyBase.New(manager,
                   noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing fills the delegate slot that the getList constructors use, so rows are chosen by
    ''' filterExpression and sort.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   filterExpression As String,
                   sort As String)
        MyBase.New(manager,
                   Nothing,
                   filterExpression,
                   sort)
    End Sub

    ''' <summary>
    ''' An empty sort string is passed, so no ordering is requested here.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                    filterExpression As String)
        MyBase.New(manager,
                   Nothing,
                   filterExpression,
                   "")
    End Sub

    ''' <summary>
    ''' Builds the list from the supplied delegate instead of a filter. sort and sourceList are
    ''' handed to the base table unchanged.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   getList As Func(Of IEnumerable(Of DocHdrHist)),
                   sort As String,
                   sourceList As DocHdrHists)
        MyBase.New(manager,
                   getList,
                   sort,
                   sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   getList As Func(Of IEnumerable(Of DocHdrHist)),
                   sourceList As DocHdrHists)
        MyBase.New(manager,
                   getList,
                   "",
                   sourceList)
    End Sub

    ''' <summary>
    ''' Scopes the list to one deduction: the filter becomes ([InvDeductionKey] = '&lt;deduction Key
    ''' as Guid string&gt;') with no sort.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   deduction As Deduction)
        MyBase.New(manager,
                   Nothing,
                   $"([InvDeductionKey] = '{deduction.Key.ToString()}')", "")

        ' The parent is stored under "InvDeduction". The InvDeduction property must read the same
        ' name, and InsertItemCore relies on that property to copy the key onto new rows.
        SetParentObj(Of Deduction)("InvDeduction", deduction)

    End Sub

    Friend ReadOnly Property InvDeduction As Deduction
        Get
            Return GetParentObj(Of Deduction)("InvDeduction")
        End Get
    End Property


    ''' <summary>
    ''' The header parent is matched against the HistKeyFrom column, so this list holds the history
    ''' rows whose HistKeyFrom equals the header's Key.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   docHdr As DocHdr)
        MyBase.New(manager,
                   Nothing,
                   $"([HistKeyFrom] = '{docHdr.Key.ToString()}')", "")

        ' Stored as "HistKeyFromObj"; this name is shared with the property below and with the
        ' HistKeyFrom copy in InsertItemCore.
        SetParentObj(Of DocHdr)("HistKeyFromObj", docHdr)

    End Sub

    Friend ReadOnly Property HistKeyFromObj As DocHdr
        Get
            Return GetParentObj(Of DocHdr)("HistKeyFromObj")
        End Get
    End Property


    ''' <summary>
    ''' Same scoping pattern, with the filter on DocParamKey and the parent stored as "DocParam".
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   docParam As DocParam)
        MyBase.New(manager,
                   Nothing,
                   $"([DocParamKey] = '{docParam.Key.ToString()}')", "")

        SetParentObj(Of DocParam)("DocParam", docParam)

    End Sub

    Friend ReadOnly Property DocParam As DocParam
        Get
            Return GetParentObj(Of DocParam)("DocParam")
        End Get
    End Property


    Friend Sub New(manager As InvoiceManager,
                   docSource As DocSource)
        MyBase.New(manager,
                   Nothing,
                   $"([DocSourceKey] = '{docSource.Key.ToString()}')", "")

        SetParentObj(Of DocSource)("DocSource", docSource)

    End Sub

    Friend ReadOnly Property DocSource As DocSource
        Get
            Return GetParentObj(Of DocSource)("DocSource")
        End Get
    End Property


    ''' <summary>
    ''' Same scoping pattern, with the filter on DocTypeKey and the parent stored as "DocType".
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   docType As DocType)
        MyBase.New(manager,
                   Nothing,
                   $"([DocTypeKey] = '{docType.Key.ToString()}')", "")

        SetParentObj(Of DocType)("DocType", docType)

    End Sub

    Friend ReadOnly Property DocType As DocType
        Get
            Return GetParentObj(Of DocType)("DocType")
        End Get
    End Property


    ''' <summary>
    ''' The InvAddition parent is stored under "InvAdd", a name different from the parameter. The
    ''' InvAdd property and InsertItemCore use that same name.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   invAddition As InvAddition)
        MyBase.New(manager,
                   Nothing,
                   $"([InvAddKey] = '{invAddition.Key.ToString()}')", "")

        SetParentObj(Of InvAddition)("InvAdd", invAddition)

    End Sub

    Friend ReadOnly Property InvAdd As InvAddition
        Get
            Return GetParentObj(Of InvAddition)("InvAdd")
        End Get
    End Property


#Region "Manager"


    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property


    ''' <summary>
    ''' Scans the loaded items one by one. It returns Nothing both for an empty list and when no
    ''' item carries the key.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As DocHdrHist

        Return If(Count > 0,
                   (From itm In Me
                       Where itm.Key = key).FirstOrDefault,
                   Nothing)

    End Function

#End Region

    ''' <summary>
    ''' Before the row is handed to the base insertion, the key of each parent this list was scoped
    ''' with is copied onto it. For example, a row added to a deduction-scoped list gets that
    ''' deduction's Key as InvDeductionKey. Parents that are not set leave the item's keys as they
    ''' were, and a Nothing item skips the copying.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As DocHdrHist)

        If item IsNot Nothing Then
            If InvDeduction IsNot Nothing Then
                item.InvDeductionKey = InvDeduction.Key
            End If
            If HistKeyFromObj IsNot Nothing Then
                item.HistKeyFrom = HistKeyFromObj.Key
            End If
            If DocParam IsNot Nothing Then
                item.DocParamKey = DocParam.Key
            End If
            If DocSource IsNot Nothing Then
                item.DocSourceKey = DocSource.Key
            End If
            If DocType IsNot Nothing Then
                item.DocTypeKey = DocType.Key
            End If
            If InvAdd IsNot Nothing Then
                item.InvAddKey = InvAdd.Key
            End If

        End If

        ' The keys are assigned before this call, so the row is already linked to its parent when
        ' the base table takes it in.
        MyBase.InsertItemCore(index, item)

    End Sub


End Class
