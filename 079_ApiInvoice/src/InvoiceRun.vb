' Wraps one row of the invoice-run table as a typed object whose properties read and write named
' columns through the base row accessors, so every value lives in the underlying row and none in
' fields of this class. Attributes on the class and on each property carry table name, captions,
' display order, field use and length limits for the data layer and generated views. Every column
' property except Key is marked Editable(False). ToString builds a one-line label from run number,
' type, parameter and status. The validation and reference-data hooks all return True, so saving
' and deleting add no checks or side work here.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel

''' <summary>
''' ConflictOption.OverwriteChanges is the ADO.NET setting under which rows are matched by key
''' alone, so a later save overwrites concurrent edits instead of detecting them; DefaultSort is the
''' same string the collection constructors pass literally.
''' </summary>
<Ixtelix.Data.GridEditableAttribute(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblInvoiceRuns", DataTableName:="InvoiceRuns", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="RunType, Status, RunNr")>
<DisplayName("Fakturaläufe")>
<Description("Tabelle: tblInvoiceRuns. <caption=Fakturaläufe> <grid=0> <tableuse=edit>")>
Public Class InvoiceRun
    Inherits Ixtelix.Data.DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' Produces "RunNr - type name - DocParam - status name"; for RunNr 12, RunType 2, DocParam
    ''' "Nord" and Status 1 it yields "12 - &lt;name for type 2&gt; - Nord - &lt;name for status
    ''' 1&gt;", and a blank DocParam drops that part and its separator.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append(RunNr)
        sb.Append(" - ")
        ' The stored integer is cast to the enum before the name lookup; VB's CType accepts any
        ' integer, so a value outside the enum's members still reaches the name function.
        sb.Append(GetInvRunTypeName(CType(RunType, InvoiceRunType)))
        If Not String.IsNullOrWhiteSpace(DocParam) Then
            ' RunNr and " - " are already in the buffer, so its length is above zero here and the
            ' separator is always written; the same holds for the check before the status.
            If sb.Length > 0 Then sb.Append(" - ")
            sb.Append(DocParam)
        End If
        If sb.Length > 0 Then sb.Append(" - ")
        sb.Append(GetInvRunStatusName(CType(Status, InvRunStatus)))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Override to implement additional validating logic.
    ''' </summary>
    ''' <remarks>Must return True if record is valid.</remarks>
    Protected Overrides Function Validating() As Boolean
        ' Adds no rule beyond the base class, so every record passes this hook.
        Return True
    End Function


    ''' <summary>
    ''' Removes nothing besides the row itself and reports True.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Override to implement logic saving reference data of this object. (Called by Save after data is saved)
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean

        ' Saves nothing besides the row itself and reports True.
        Return True
    End Function

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key, read-only in this class; the metadata hides it and excludes it from
            ' search and filter.
            Return MyBase.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Lauf-Nr.")>
    <Description("Feld: RunNr. <caption=Lauf-Nr.> <fielduse=view> <prompt=Fakturalaufnummer> <sort=2>")>
    <Display(Name:="Lauf-Nr.", ShortName:="Lauf-Nr.", Prompt:="Fakturalaufnummer", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="RunNr", Usage:=Ixtelix.Data.Usage.View, IsUnique:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public Property RunNr As Integer
        Get
            ' Passes 0 as the default value; the metadata marks the column unique, which ItemByUk
            ' and GetNextInvRunNr in the run collection depend on.
            Return GetRowValue(Of Integer)("RunNr", 0)
        End Get
        Set(value As Integer)
            MyBase.SetRowValue(Of Integer)("RunNr", value)
        End Set
    End Property

    <DisplayName("Fakturalaufart")>
    <Description("Feld: RunType. 1=Recyclable / Wertstoff/Reinigung , 2=Trash / Kehricht , 3=Rent / Miete, 4=Dispo Aufträe/Transport, 5=Sammellauf <caption=Fakturalaufart> <fielduse=view> <prompt=Art des Fakturalaufes> <sort=3>")>
    <Display(Name:="Fakturalaufart", Description:="1=Recyclable / Wertstoff/Reinigung , 2=Trash / Kehricht , 3=Rent / Miete, 4=Dispo Aufträe/Transport, 5=Sammellauf", ShortName:="Fakturalaufart", Prompt:="Art des Fakturalaufes", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="RunType", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property RunType As Integer
        Get
            ' Integer code whose description lists the run kinds 1 to 5; the default value passed
            ' is 0, outside that list, and ToString casts the value to InvoiceRunType.
            Return GetRowValue(Of Integer)("RunType", 0)
        End Get
        Set(value As Integer)
            MyBase.SetRowValue(Of Integer)("RunType", value)
        End Set
    End Property

    <DisplayName("Vatutadatum")>
    <Description("Feld: ValueDate. <caption=Vatutadatum> <fielduse=view> <prompt=Valutadatum> <sort=4>")>
    <Display(Name:="Vatutadatum", ShortName:="Vatutadatum", Prompt:="Valutadatum", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ValueDate", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ValueDate As DateTime
        Get
            ' DateTime cannot be Nothing, so a fixed 1 January 1900 is supplied as the default
            ' value in place of a missing date.
            Return GetRowValue(Of DateTime)("ValueDate", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As DateTime)
            MyBase.SetRowValue(Of DateTime)("ValueDate", value)
        End Set
    End Property

    <DisplayName("Fakturaparameter")>
    <Description("Feld: DocParam. <caption=Fakturaparameter> <fielduse=view> <prompt=Fakturaparameter> <sort=5>")>
    <Display(Name:="Fakturaparameter", ShortName:="Fakturaparameter", Prompt:="Fakturaparameter", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DocParam", Usage:=Ixtelix.Data.Usage.View, MaxLength:=50)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DocParam As String
        Get
            ' No default is passed for this string; ToString treats Nothing, empty and whitespace
            ' alike and leaves the part out. MaxLength 50 is metadata only, and the setter does
            ' not check it.
            Return MyBase.GetRowValue(Of String)("DocParam")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("DocParam", value)
        End Set
    End Property

    <DisplayName("Datm von")>
    <Description("Feld: DateFrom. Abrechnungszeitraum von <caption=Datm von> <fielduse=view> <prompt=Datum von> <sort=6>")>
    <Display(Name:="Datm von", Description:="Abrechnungszeitraum von", ShortName:="Datm von", Prompt:="Datum von", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateFrom", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DateFrom As DateTime?
        Get
            ' DateFrom and DateTo are nullable and, per their descriptions, bound the billing
            ' period; nothing in this class relates the two, and Validating accepts any pair.
            Return MyBase.GetRowValue(Of DateTime?)("DateFrom")
        End Get
        Set(value As DateTime?)
            MyBase.SetRowValue(Of DateTime?)("DateFrom", value)
        End Set
    End Property

    <DisplayName("Datum bis")>
    <Description("Feld: DateTo. Abrechnungszeitraum bis <caption=Datum bis> <fielduse=view> <prompt=Datum bis> <sort=7>")>
    <Display(Name:="Datum bis", Description:="Abrechnungszeitraum bis", ShortName:="Datum bis", Prompt:="Datum bis", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateTo", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property DateTo As DateTime?
        Get
            Return MyBase.GetRowValue(Of DateTime?)("DateTo")
        End Get
        Set(value As DateTime?)
            MyBase.SetRowValue(Of DateTime?)("DateTo", value)
        End Set
    End Property

    <DisplayName("AREA Code")>
    <Description("Feld: Area. <caption=AREA Code> <fielduse=view> <prompt=Gebietscode> <sort=8>")>
    <Display(Name:="AREA Code", ShortName:="AREA Code", Prompt:="Gebietscode", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Area", Usage:=Ixtelix.Data.Usage.View, MaxLength:=255)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Area As String
        Get
            ' The MaxLength values on this and the following string columns (255, 250, 500, 250,
            ' 250) are metadata only; the setters store whatever they are given.
            Return MyBase.GetRowValue(Of String)("Area")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("Area", value)
        End Set
    End Property

    <DisplayName("Kehrichtart")>
    <Description("Feld: WasteType. <caption=Kehrichtart> <fielduse=view> <prompt=Kehrichtart> <sort=9>")>
    <Display(Name:="Kehrichtart", ShortName:="Kehrichtart", Prompt:="Kehrichtart", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="WasteType", Usage:=Ixtelix.Data.Usage.View, MaxLength:=250)>
    <Editable(False)>
    <Browsable(True)>
    Public Property WasteType As String
        Get
            Return MyBase.GetRowValue(Of String)("WasteType")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("WasteType", value)
        End Set
    End Property

    <DisplayName("Adresse")>
    <Description("Feld: Adr. <caption=Adresse> <fielduse=view> <prompt=Adresse> <sort=10>")>
    <Display(Name:="Adresse", ShortName:="Adresse", Prompt:="Adresse", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Adr", Usage:=Ixtelix.Data.Usage.View, MaxLength:=500)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Adr As String
        Get
            Return MyBase.GetRowValue(Of String)("Adr")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("Adr", value)
        End Set
    End Property

    <DisplayName("Tour")>
    <Description("Feld: Tour. <caption=Tour> <fielduse=view> <prompt=Tour> <sort=11>")>
    <Display(Name:="Tour", ShortName:="Tour", Prompt:="Tour", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Tour", Usage:=Ixtelix.Data.Usage.View, MaxLength:=250)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Tour As String
        Get
            Return MyBase.GetRowValue(Of String)("Tour")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("Tour", value)
        End Set
    End Property

    <DisplayName("Behälter")>
    <Description("Feld: ObjItem. <caption=Behälter> <fielduse=view> <prompt=Behälter> <sort=12>")>
    <Display(Name:="Behälter", ShortName:="Behälter", Prompt:="Behälter", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ObjItem", Usage:=Ixtelix.Data.Usage.View, MaxLength:=250)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ObjItem As String
        Get
            Return MyBase.GetRowValue(Of String)("ObjItem")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("ObjItem", value)
        End Set
    End Property

    <DisplayName("Startzeit")>
    <Description("Feld: RunStartTime. <caption=Startzeit> <fielduse=view> <prompt=Gestartet um> <sort=13>")>
    <Display(Name:="Startzeit", ShortName:="Startzeit", Prompt:="Gestartet um", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="RunStartTime", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property RunStartTime As DateTime?
        Get
            ' Start and end times are nullable, so a run without either reads as Nothing rather
            ' than a sentinel date.
            Return MyBase.GetRowValue(Of DateTime?)("RunStartTime")
        End Get
        Set(value As DateTime?)
            MyBase.SetRowValue(Of DateTime?)("RunStartTime", value)
        End Set
    End Property

    <DisplayName("Endzeit")>
    <Description("Feld: RunEndTime. <caption=Endzeit> <fielduse=view> <prompt=Beendet um> <sort=14>")>
    <Display(Name:="Endzeit", ShortName:="Endzeit", Prompt:="Beendet um", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="RunEndTime", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property RunEndTime As DateTime?
        Get
            Return MyBase.GetRowValue(Of DateTime?)("RunEndTime")
        End Get
        Set(value As DateTime?)
            MyBase.SetRowValue(Of DateTime?)("RunEndTime", value)
        End Set
    End Property

    <DisplayName("Ausgeführt von")>
    <Description("Feld: RunUser. <caption=Ausgeführt von> <fielduse=view> <prompt=Ausgeführt von> <sort=15>")>
    <Display(Name:="Ausgeführt von", ShortName:="Ausgeführt von", Prompt:="Ausgeführt von", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="RunUser", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property RunUser As String
        Get
            ' RunUser, InvociesMailedUser, ClosedUser and UserEdited share a metadata MaxLength of
            ' 25.
            Return MyBase.GetRowValue(Of String)("RunUser")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("RunUser", value)
        End Set
    End Property

    <DisplayName("Status")>
    <Description("Feld: Status. 0=Offen, 1=Abgeschlossen <caption=Status> <fielduse=view> <prompt=Status> <sort=16>")>
    <Display(Name:="Status", Description:="0=Offen, 1=Abgeschlossen", ShortName:="Status", Prompt:="Status", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Status", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property Status As Integer
        Get
            ' Default value 0, which the description lists as open (1 is closed); ToString casts
            ' it to InvRunStatus, and the default sort orders by RunType, then Status, then RunNr.
            Return GetRowValue(Of Integer)("Status", 0)
        End Get
        Set(value As Integer)
            MyBase.SetRowValue(Of Integer)("Status", value)
        End Set
    End Property

    <DisplayName("Mailstatus")>
    <Description("Feld: InvoicesMailed. status true if invoices mailed <caption=Mailstatus> <fielduse=view> <prompt=Wahr wenn Rechnungen schon mal gesendet wurden> <sort=17>")>
    <Display(Name:="Mailstatus", Description:="status true if invoices mailed", ShortName:="Mailstatus", Prompt:="Wahr wenn Rechnungen schon mal gesendet wurden", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvoicesMailed", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property InvoicesMailed As Boolean
        Get
            ' False is passed as the default value.
            Return GetRowValue(Of Boolean)("InvoicesMailed", False)
        End Get
        Set(value As Boolean)
            MyBase.SetRowValue(Of Boolean)("InvoicesMailed", value)
        End Set
    End Property

    <DisplayName("Benutzer")>
    <Description("Feld: InvociesMailedUser. name of user mailed <caption=Benutzer> <fielduse=view> <prompt=Name des Benutzers welcher Mails versandt hat> <sort=18>")>
    <Display(Name:="Benutzer", Description:="name of user mailed", ShortName:="Benutzer", Prompt:="Name des Benutzers welcher Mails versandt hat", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="InvociesMailedUser", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property InvociesMailedUser As String
        Get
            ' The column key string must match the metadata FieldName exactly as spelled, since
            ' the accessor looks the column up by this name.
            Return MyBase.GetRowValue(Of String)("InvociesMailedUser")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("InvociesMailedUser", value)
        End Set
    End Property

    <DisplayName("Abgeschlossen am")>
    <Description("Feld: ClosedDate. <caption=Abgeschlossen am> <fielduse=view> <prompt=Abgeschlossen am> <sort=19>")>
    <Display(Name:="Abgeschlossen am", ShortName:="Abgeschlossen am", Prompt:="Abgeschlossen am", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ClosedDate", Usage:=Ixtelix.Data.Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ClosedDate As DateTime?
        Get
            ' ClosedDate and ClosedUser are set independently of Status; this class does not tie
            ' them together.
            Return MyBase.GetRowValue(Of DateTime?)("ClosedDate")
        End Get
        Set(value As DateTime?)
            MyBase.SetRowValue(Of DateTime?)("ClosedDate", value)
        End Set
    End Property

    <DisplayName("Abgeschlossen von")>
    <Description("Feld: ClosedUser. <caption=Abgeschlossen von> <fielduse=view> <prompt=Abgeschlossen von> <sort=20>")>
    <Display(Name:="Abgeschlossen von", ShortName:="Abgeschlossen von", Prompt:="Abgeschlossen von", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ClosedUser", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public Property ClosedUser As String
        Get
            Return MyBase.GetRowValue(Of String)("ClosedUser")
        End Get
        Set(value As String)
            MyBase.SetRowValue(Of String)("ClosedUser", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <sort=22>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View, NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' No setter, so the value can only come from the row; the same 1900 default as
            ' ValueDate is supplied.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=23>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only; "sys" is supplied as the default value.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                      "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            ' The Obsolete flag is False, so callers get a compiler warning rather than an error;
            ' it returns the same object as Manager.
            Return MyBase.Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As InvoiceRun
        Get
            ' Returns the instance itself, letting property-based consumers reach the whole object
            ' through a named, browsable property.
            Return Me
        End Get
    End Property

End Class
