' Maps the tblDeliverType table onto two classes: DeliverTypes, a typed collection built through
' the generic Table base, and DeliverType, one row wrapped by DataRowObject. Each DeliverType
' property reads or writes a named column through GetRowValue and SetRowValue, so the row data
' lives in the base class and not in fields here. Attributes on both classes and on each property
' hold table, column, caption, order, length and key metadata for the data layer and for display.
' Apart from the attributes, the only logic here is a primary-key lookup in the collection and the
' display text of a row.
Option Infer On
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Collection of DeliverType rows owned by an InvoiceManager; every constructor is Friend, so only
''' code in the same assembly can create one, normally through the manager.
''' </summary>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDeliverType",
DataTableName:="DeliverType",
ConflictOption:=ConflictOption.OverwriteChanges,
FilteringOnServer:=True)>
<Description("Tabelle: tblDeliverType. Table for deliverytypes (Versandart) like Post, Fax, DHL, etc.")>
<DisplayName("Versandarten")>
Public Class DeliverTypes
    Inherits Table(Of DeliverType, InvoiceManager)

    ''' <summary>
    ''' Passes only the manager, so the base class decides whether and how rows are loaded.
    ''' </summary>
    Friend Sub New(ByVal manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' The noLoadData flag is handed straight to the base, which decides whether the rows are
    ''' fetched now.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing goes in the list-source slot, so the base builds the rows from the filter expression
    ''' and sort order instead of a delegate.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Same as the filter-and-sort overload but with no sort text.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Builds the collection from the getList delegate rather than a filter, with sourceList given
    ''' to the base as the related collection.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of DeliverType)), sort As String, sourceList As DeliverTypes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Delegate-based overload without a sort order.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of DeliverType)), sourceList As DeliverTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' Returns the same object as Manager; the Obsolete attribute makes the compiler warn every
    ''' caller, and Browsable(False) hides it from property grids.
    ''' </summary>
    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Access by primary key
    ''' </summary>
    Public Function ItemByPk(key As Guid) As DeliverType
        ' Linear scan comparing each row's Key with the argument; the Count check returns Nothing
        ' at once for an empty collection. With rows keyed A and B, asking for B returns the
        ' second row and asking for any other Guid returns Nothing. If two rows shared a key, the
        ' first one in enumeration order would win.
        Return If(Me.Count <= 0, Nothing, (From itm In Me Where itm.Key.Equals(key)).FirstOrDefault)
    End Function

End Class

''' <summary>
''' Table for deliverytypes (Versandart) like Post, Fax, DHL, etc.
''' </summary>
<Description("Tabelle: tblDeliverType. Table for deliverytypes (Versandart) like Post, Fax, DHL, etc.")>
<DisplayName("Versandarten")>
<EntityClassMetadata(TableName:="tblDeliverType",
DataTableName:="DeliverType",
ConflictOption:=ConflictOption.OverwriteChanges,
FilteringOnServer:=True)>
<GridEditable(True)>
Public Class DeliverType
    Inherits DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' Parameterless constructor with no body; all values come from the underlying row through the
    ''' base class.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <returns>Guid</returns>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <DisplayName("Key")>
    <Display(Name:="Key", shortname:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Primary key column used by DeliverTypes.ItemByPk; it is read-only here despite
            ' Editable(True), because no setter exists.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Types of Delivers like Per Post, Mail, etc. german
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Feld: DeliveryTypeD. Types of Delivers like Per Post, Mail, etc. german <caption=D-Versandart> <fielduse=edit> <prompt=Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) deutsch> <sort=2>")>
    <DisplayName("D-Versandart")>
    <Display(Name:="D-Versandart",
              Shortname:="D-Versandart",
              Prompt:="Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) deutsch",
              Order:=2,
              AutoGenerateField:=True,
              AutoGenerateFilter:=True,
              Description:="Types of Delivers like Per Post, Mail, etc. german")>
    <EntityMemberMetadata(FieldName:="DeliveryTypeD", MaxLength:=35)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryTypeD() As String
        Get
            ' German name, which ToString also returns.
            Return GetRowValue(Of String)("DeliveryTypeD")
        End Get
        Set(ByVal value As String)
            ' The value is written unchanged; the MaxLength of 35 is only metadata, and nothing
            ' here trims or checks it.
            SetRowValue(Of String)("DeliveryTypeD", value)
        End Set
    End Property

    ''' <summary>
    ''' Types of Delivers like Per Post, Mail, etc. french
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Feld: DeliveryTypeF. Types of Delivers like Per Post, Mail, etc. french <caption=F-Versandart> <fielduse=edit> <prompt=Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) franz.> <sort=3>")>
    <DisplayName("F-Versandart")>
    <Display(Name:="F-Versandart",
              Shortname:="F-Versandart",
              Prompt:="Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) franz.",
              Order:=3,
              AutoGenerateField:=True,
              AutoGenerateFilter:=True,
              Description:="Types of Delivers like Per Post, Mail, etc. french")>
    <EntityMemberMetadata(FieldName:="DeliveryTypeF", MaxLength:=35)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryTypeF() As String
        Get
            ' French name, read from its own column in the same way as the German one.
            Return GetRowValue(Of String)("DeliveryTypeF")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeliveryTypeF", value)
        End Set
    End Property

    ''' <summary>
    ''' Types of Delivers like Per Post, Mail, etc. italian
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Feld: DeliveryTypeI. Types of Delivers like Per Post, Mail, etc. italian <caption=I-Versandart> <fielduse=edit> <prompt=Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) Ital.> <sort=4>")>
    <DisplayName("I-Versandart")>
    <Display(Name:="I-Versandart",
              Shortname:="I-Versandart",
              Prompt:="Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) Ital.",
              Order:=4,
              AutoGenerateField:=True,
              AutoGenerateFilter:=True,
              Description:="Types of Delivers like Per Post, Mail, etc. italian")>
    <EntityMemberMetadata(FieldName:="DeliveryTypeI", MaxLength:=35)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryTypeI() As String
        Get
            ' Italian name; the setter below likewise writes the value without a length check.
            Return GetRowValue(Of String)("DeliveryTypeI")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeliveryTypeI", value)
        End Set
    End Property

    ''' <summary>
    ''' Types of Delivers like Per Post, Mail, etc. englisch
    ''' </summary>
    ''' <returns>String</returns>
    <Description("Feld: DeliveryTypeE. Types of Delivers like Per Post, Mail, etc. englisch <caption=E-Versandart> <fielduse=edit> <prompt=Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) englisch> <sort=5>")>
    <DisplayName("E-Versandart")>
    <Display(Name:="E-Versandart",
              Shortname:="E-Versandart",
              Prompt:="Typ der Lieferung (per Post, Per Mail, per Bahn. etc.) englisch",
              Order:=5,
              AutoGenerateField:=True,
              AutoGenerateFilter:=True,
              Description:="Types of Delivers like Per Post, Mail, etc. englisch")>
    <EntityMemberMetadata(FieldName:="DeliveryTypeE", MaxLength:=35)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DeliveryTypeE() As String
        Get
            ' English name; like the other three language variants it has no default, so a missing
            ' value comes back as whatever GetRowValue gives for that column.
            Return GetRowValue(Of String)("DeliveryTypeE")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeliveryTypeE", value)
        End Set
    End Property

    ''' <returns>Date</returns>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")>
    <DisplayName("Aenderungsdatum")>
    <Display(Name:="Aenderungsdatum", shortname:="Aenderungsdatum", prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Passes a fixed early date as the second argument to GetRowValue, so callers always
            ' get a Date value and never an empty one.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    ''' <returns>String</returns>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")>
    <DisplayName("Erfasser")>
    <Display(Name:="Erfasser", shortname:="Erfasser", prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Passes "sys" as the second argument to GetRowValue in the same way as DateEdited;
            ' with no setter, callers cannot change it through this class.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Same obsolete alias as on the collection, returning the base Manager.
    ''' </summary>
    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the row itself, so a bound grid column can show the whole object, whose text comes
    ''' from ToString.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As DeliverType
        Get
            Return Me
        End Get
    End Property

    ''' <summary>
    ''' Uses the German name as the display text, so a row with no DeliveryTypeD shows no text.
    ''' </summary>
    Public Overrides Function ToString() As String

        Return DeliveryTypeD
    End Function

    Protected Overrides Function Validating() As Boolean
        ' No rules are checked, so every row passes validation, including names longer than the
        ' 35-character metadata limit.
        Return True
    End Function

    ''' <summary>
    ''' No dependent data is removed before deletion; returning True reports success with no work
    ''' done.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Nothing related is saved alongside the row; the method reports success unconditionally.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean

        Return True
    End Function

End Class
