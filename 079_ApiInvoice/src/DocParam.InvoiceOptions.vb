' Exposes invoice layout, numbering and payment-slip options of a document parameter set as typed
' properties over an underlying data row. Each property reads through GetRowValue and writes
' through SetRowValue using its column name, so the class keeps no fields of its own and the row
' is the only shared state. The attributes on each property supply captions, prompts, sort
' positions 68 to 95 and length limits to generated forms and to the entity metadata layer.
' Boolean and Decimal getters pass an explicit fallback argument, while String, Integer?, Date?
' and Guid? getters pass none and can carry Nothing.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' used as a parameterset for different docs. mainly also for invoic docs with different parameterset
''' </summary>
Partial Public Class DocParam
    Inherits DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' Third invoice footer line as free text, capped at 1000 characters by the metadata; the
    ''' property itself neither trims nor checks the length, so enforcing MaxLength is left to
    ''' whatever reads the attribute.
    ''' </summary>
    <DisplayName("Fakturafuss 3")>
    <Description("Feld: InvDetBotLine3. <caption=Fakturafuss 3> <fielduse=edit> <prompt=Fakturafuss> <sort=68>")>
    <Display(Name:="Fakturafuss 3", ShortName:="Fakturafuss 3", Prompt:="Fakturafuss",
        Order:=68, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvDetBotLine3", Usage:=Usage.Edit, MaxLength:=1000)>
    <Editable(True), Browsable(True)>
    Public Property InvDetBotLine3 As String
        Get
            ' The literal "InvDetBotLine3" must stay identical to FieldName in the
            ' EntityMemberMetadata attribute; if the two drift apart, the form and this property
            ' point at different columns.
            Return GetRowValue(Of String)("InvDetBotLine3")
        End Get
        Set(value As String)
            ' The value is handed to SetRowValue as given, including Nothing or an empty string.
            SetRowValue(Of String)("InvDetBotLine3", value)
        End Set
    End Property

    <DisplayName("Fakturafuss 4")>
    <Description("Feld: InvDetBotLine4. <caption=Fakturafuss 4> <fielduse=edit> <prompt=Fakturafuss> <sort=69>")>
    <Display(Name:="Fakturafuss 4", ShortName:="Fakturafuss 4", Prompt:="Fakturafuss",
        Order:=69, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvDetBotLine4", Usage:=Usage.Edit, MaxLength:=1000)>
    <Editable(True), Browsable(True)>
    Public Property InvDetBotLine4 As String
        Get
            ' Same column-name rule as the other getters: this literal and the FieldName attribute
            ' must name the same column.
            Return GetRowValue(Of String)("InvDetBotLine4")
        End Get
        Set(value As String)
            SetRowValue(Of String)("InvDetBotLine4", value)
        End Set
    End Property

    ''' <summary>
    ''' Marks this parameter set as the one preselected in a choice; the metadata states that only
    ''' one set may hold this flag.
    ''' </summary>
    <DisplayName("Standardparameter")>
    <Description("Feld: IsDefaultParam. only one can be the standard parameter <caption=Standardparameter> <fielduse=edit> <prompt=Standardparameter bei Auswahl> <sort=70>")>
    <Display(Name:="Standardparameter", Description:="only one can be the standard parameter", ShortName:="Standardparameter",
        Prompt:="Standardparameter bei Auswahl", Order:=70, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsDefaultParam", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property IsDefaultParam As Boolean
        Get
            ' Boolean cannot hold Nothing in VB, so the getter passes False as the fallback
            ' argument and callers always get True or False.
            Return GetRowValue(Of Boolean)("IsDefaultParam", False)
        End Get
        Set(value As Boolean)
            ' Only this row's flag is written; nothing here clears the flag on other parameter
            ' sets, so setting True does not by itself keep the single-default rule.
            SetRowValue(Of Boolean)("IsDefaultParam", value)
        End Set
    End Property

    ''' <summary>
    ''' Number of periods per year; the prompt offers 12, 4, 2 or 1 and the description mentions
    ''' counting from 1 to 12, but the type is a plain Integer? with no range restriction.
    ''' </summary>
    <DisplayName("Periodenanzahl")>
    <Description("Feld: PeriodsPerYear. Nbr of Periods per Year with a button to count up from 1 to 12 <caption=Periodenanzahl> <fielduse=edit> <prompt=Anzahl Perioden (12,4,2,1)> <sort=71>")>
    <Display(Name:="Periodenanzahl", Description:="Nbr of Periods per Year with a button to count up from 1 to 12", ShortName:="Periodenanzahl",
        Prompt:="Anzahl Perioden (12,4,2,1)", Order:=71, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PeriodsPerYear", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property PeriodsPerYear As Integer?
        Get
            ' Typed as Integer?, so a caller doing arithmetic with it must handle Nothing first
            ' and must not assume the value is one of the prompted choices.
            Return GetRowValue(Of Integer?)("PeriodsPerYear")
        End Get
        Set(value As Integer?)
            ' Any integer, including 0 or negative values, and Nothing are stored unchanged; no
            ' check against the 1 to 12 range happens in this setter.
            SetRowValue(Of Integer?)("PeriodsPerYear", value)
        End Set
    End Property

    ''' <summary>
    ''' Start date of the first period according to the prompt; as Date? it can carry Nothing, which
    ''' is distinct from any real date.
    ''' </summary>
    <DisplayName("Anfangsdatum")>
    <Description("Feld: PeriodStart. <caption=Anfangsdatum> <fielduse=edit> <prompt=Datum erster Periode> <sort=72>")>
    <Display(Name:="Anfangsdatum", ShortName:="Anfangsdatum", Prompt:="Datum erster Periode",
        Order:=72, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PeriodStart", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property PeriodStart As Date?
        Get
            ' No fallback argument is given here, unlike the Boolean getters, so the nullable
            ' result is passed straight back.
            Return GetRowValue(Of Date?)("PeriodStart")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("PeriodStart", value)
        End Set
    End Property

    ''' <summary>
    ''' Company number used for VAT purposes, limited to 25 characters by metadata; the setter does
    ''' not shorten longer input.
    ''' </summary>
    <DisplayName("Firmennummer")>
    <Description("Feld: VATCompanyNbr. <caption=Firmennummer> <fielduse=edit> <prompt=Firmen-Nummer> <sort=73>")>
    <Display(Name:="Firmennummer", ShortName:="Firmennummer", Prompt:="Firmen-Nummer",
        Order:=73, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="VATCompanyNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property VATCompanyNbr As String
        Get
            Return GetRowValue(Of String)("VATCompanyNbr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("VATCompanyNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' VAT number with the same 25-character metadata limit as VATCompanyNbr; the two are stored in
    ''' separate columns and nothing keeps them consistent with each other.
    ''' </summary>
    <DisplayName("Mwst-Nummer")>
    <Description("Feld: VATNbr. <caption=Mwst-Nummer> <fielduse=edit> <prompt=MWST-Nummer> <sort=74>")>
    <Display(Name:="Mwst-Nummer", ShortName:="Mwst-Nummer", Prompt:="MWST-Nummer",
        Order:=74, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="VATNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property VATNbr As String
        Get
            Return GetRowValue(Of String)("VATNbr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("VATNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoice per invoice address. This and the following invoice and display flags through
    ''' ShowPosField use Usage.Hidden, AutoGenerateField and AutoGenerateFilter False plus NoSearch
    ''' and NoFilter, so generated forms, searches and filters omit them, while Editable(True) and
    ''' Browsable(True) still let code and property grids change them.
    ''' </summary>
    <DisplayName("Rechnung/Rechnunsgadresse")>
    <Description("Feld: InvoicePerInvAdr. Invoice per Invoiceadress <caption=Rechnung/Rechnunsgadresse> <fielduse=hidden> <prompt=Rechnung pro Rechungsadresse> <sort=75>")>
    <Display(Name:="Rechnung/Rechnunsgadresse", Description:="Invoice per Invoiceadress", ShortName:="Rechnung/Rechnunsgadresse",
        Prompt:="Rechnung pro Rechungsadresse", Order:=75, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvoicePerInvAdr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property InvoicePerInvAdr As Boolean
        Get
            ' Returns False when the fallback applies, so an unset grouping flag reads as switched
            ' off.
            Return GetRowValue(Of Boolean)("InvoicePerInvAdr", False)
        End Get
        Set(value As Boolean)
            ' Writing True here does not reset InvoicePerPlace or InvoicePerObject; the grouping
            ' flags are independent columns and this class does not make them mutually exclusive.
            SetRowValue(Of Boolean)("InvoicePerInvAdr", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoice per site address, a hidden grouping flag like InvoicePerInvAdr, stored in its own
    ''' column.
    ''' </summary>
    <DisplayName("Rechnung/Standort")>
    <Description("Feld: InvoicePerPlace. Invoice per Place <caption=Rechnung/Standort> <fielduse=hidden> <prompt=Rechnung pro Standortadresse> <sort=76>")>
    <Display(Name:="Rechnung/Standort", Description:="Invoice per Place", ShortName:="Rechnung/Standort",
        Prompt:="Rechnung pro Standortadresse", Order:=76, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvoicePerPlace", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property InvoicePerPlace As Boolean
        Get
            ' False fallback, so a missing value means no split by place.
            Return GetRowValue(Of Boolean)("InvoicePerPlace", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvoicePerPlace", value)
        End Set
    End Property

    ''' <summary>
    ''' Invoice per object, the third hidden grouping flag; its prompt and caption are kept as they
    ''' stand in the metadata.
    ''' </summary>
    <DisplayName("Rechnung/Object")>
    <Description("Feld: InvoicePerObject. Invoice per Object <caption=Rechnung/Object> <fielduse=hidden> <prompt=Rechnung proObject> <sort=77>")>
    <Display(Name:="Rechnung/Object", Description:="Invoice per Object", ShortName:="Rechnung/Object",
        Prompt:="Rechnung proObject", Order:=77, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvoicePerObject", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property InvoicePerObject As Boolean
        Get
            ' False fallback, same as the other grouping flags.
            Return GetRowValue(Of Boolean)("InvoicePerObject", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvoicePerObject", value)
        End Set
    End Property

    ''' <summary>
    ''' Display toggle for showing each object per event on the document; hidden from generated UI
    ''' like the grouping flags.
    ''' </summary>
    <DisplayName("Anzeig/Object")>
    <Description("Feld: ObjectPerEvent. Schwoing each object per event <caption=Anzeig/Object> <fielduse=hidden> <prompt=Anzeige Object pro Leerung> <sort=78>")>
    <Display(Name:="Anzeig/Object", Description:="Schwoing each object per event", ShortName:="Anzeig/Object",
        Prompt:="Anzeige Object pro Leerung", Order:=78, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ObjectPerEvent", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property ObjectPerEvent As Boolean
        Get
            ' Reads False when the fallback applies, which leaves the per-object display switched
            ' off.
            Return GetRowValue(Of Boolean)("ObjectPerEvent", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("ObjectPerEvent", value)
        End Set
    End Property

    ''' <summary>
    ''' Display toggle for showing each docking per event; hidden and excluded from search and
    ''' filter.
    ''' </summary>
    <DisplayName("Anzeig/Andock")>
    <Description("Feld: DockingPerEvent. Schwoing each docking per event <caption=Anzeig/Andock> <fielduse=hidden> <prompt=Anzeige pro Andockung> <sort=79>")>
    <Display(Name:="Anzeig/Andock", Description:="Schwoing each docking per event", ShortName:="Anzeig/Andock",
        Prompt:="Anzeige pro Andockung", Order:=79, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DockingPerEvent", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property DockingPerEvent As Boolean
        Get
            ' False fallback, like the other display toggles.
            Return GetRowValue(Of Boolean)("DockingPerEvent", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("DockingPerEvent", value)
        End Set
    End Property

    ''' <summary>
    ''' Display toggle for showing the installation fee per installation event rather than as a
    ''' whole; hidden from generated UI.
    ''' </summary>
    <DisplayName("Montagegebühr/Montage")>
    <Description("Feld: InstallFeePerEvent. Showing Installationfee per event <caption=Montagegebühr/Montage> <fielduse=hidden> <prompt=Anzeige Montagegebühr pro Montage> <sort=80>")>
    <Display(Name:="Montagegebühr/Montage", Description:="Showing Installationfee per event", ShortName:="Montagegebühr/Montage",
        Prompt:="Anzeige Montagegebühr pro Montage", Order:=80, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InstallFeePerEvent", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property InstallFeePerEvent As Boolean
        Get
            ' Reads False through the fallback when nothing is set.
            Return GetRowValue(Of Boolean)("InstallFeePerEvent", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InstallFeePerEvent", value)
        End Set
    End Property

    ''' <summary>
    ''' Display toggle for listing each weighing event on the document individually.
    ''' </summary>
    <DisplayName("Anzeige/Leerung")>
    <Description("Feld: WeighingPerEvent. showing each weighing event <caption=Anzeige/Leerung> <fielduse=hidden> <prompt=Jede Leerung anzeigen> <sort=81>")>
    <Display(Name:="Anzeige/Leerung", Description:="showing each weighing event", ShortName:="Anzeige/Leerung",
        Prompt:="Jede Leerung anzeigen", Order:=81, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeighingPerEvent", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property WeighingPerEvent As Boolean
        Get
            ' False fallback, so individual weighing events are not listed unless the flag is set.
            Return GetRowValue(Of Boolean)("WeighingPerEvent", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("WeighingPerEvent", value)
        End Set
    End Property

    ''' <summary>
    ''' Report toggle that makes the delivery note field visible on the printed document.
    ''' </summary>
    <DisplayName("Anzeige/Lieferschein")>
    <Description("Feld: ShowDeliveryField. showing the Lieferschein field on the report <caption=Anzeige/Lieferschein> <fielduse=hidden> <prompt=Feld für Lieferschein anzeigen> <sort=82>")>
    <Display(Name:="Anzeige/Lieferschein", Description:="showing the Lieferschein field on the report", ShortName:="Anzeige/Lieferschein",
        Prompt:="Feld für Lieferschein anzeigen", Order:=82, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ShowDeliveryField", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property ShowDeliveryField As Boolean
        Get
            ' Reads False through the fallback, so the delivery note field stays off by default.
            Return GetRowValue(Of Boolean)("ShowDeliveryField", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("ShowDeliveryField", value)
        End Set
    End Property

    ''' <summary>
    ''' Report toggle for printing the VAT coding per line in the detail section.
    ''' </summary>
    <DisplayName("Anzeige/MwSt Code")>
    <Description("Feld: ShowVATCoding. showing VAT coding on the report <caption=Anzeige/MwSt Code> <fielduse=hidden> <prompt=Mwst Vercodung pro Satz in Detail anzeigen> <sort=83>")>
    <Display(Name:="Anzeige/MwSt Code", Description:="showing VAT coding on the report", ShortName:="Anzeige/MwSt Code",
        Prompt:="Mwst Vercodung pro Satz in Detail anzeigen", Order:=83, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ShowVATCoding", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property ShowVATCoding As Boolean
        Get
            ' Reads False through the fallback, so VAT coding is not printed unless set.
            Return GetRowValue(Of Boolean)("ShowVATCoding", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("ShowVATCoding", value)
        End Set
    End Property

    ''' <summary>
    ''' Report toggle for printing the line position field; last of the hidden flags, so sort order
    ''' 85 onward is editable again.
    ''' </summary>
    <DisplayName("Anzeige/Position")>
    <Description("Feld: ShowPosField. showing the Pos field on the report <caption=Anzeige/Position> <fielduse=hidden> <prompt=Feld für Zeilenposition anzeigen> <sort=84>")>
    <Display(Name:="Anzeige/Position", Description:="showing the Pos field on the report", ShortName:="Anzeige/Position",
        Prompt:="Feld für Zeilenposition anzeigen", Order:=84, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ShowPosField", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property ShowPosField As Boolean
        Get
            ' Reads False through the fallback.
            Return GetRowValue(Of Boolean)("ShowPosField", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("ShowPosField", value)
        End Set
    End Property

    ''' <summary>
    ''' Minimum amount from which an invoice is generated, per the prompt; Decimal is non-nullable,
    ''' so there is no way to express "no minimum" other than a value such as 0.
    ''' </summary>
    <DisplayName("Min. Fakturabetrag")>
    <Description("Feld: InvoiceMinAmount. min amount for generating invoice <caption=Min. Fakturabetrag> <fielduse=edit> <prompt=Min. Fakturabetrag wo Rechnung erstellt wird> <sort=85>")>
    <Display(Name:="Min. Fakturabetrag", Description:="min amount for generating invoice", ShortName:="Min. Fakturabetrag",
        Prompt:="Min. Fakturabetrag wo Rechnung erstellt wird", Order:=85, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceMinAmount", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True), Browsable(True)>
    Public Property InvoiceMinAmount As Decimal
        Get
            ' The fallback literal 0 is an Integer that VB widens to Decimal for the call, so an
            ' unset amount reads as 0D.
            Return GetRowValue(Of Decimal)("InvoiceMinAmount", 0)
        End Get
        Set(value As Decimal)
            ' No sign or scale check is made; a negative amount is stored as given, and the
            ' metadata MaxLength of 19 concerns its text form, not the Decimal itself.
            SetRowValue(Of Decimal)("InvoiceMinAmount", value)
        End Set
    End Property

    ''' <summary>
    ''' Marks whether the amounts on the document are to be understood as including VAT.
    ''' </summary>
    <DisplayName("Inklusive MwSt")>
    <Description("Feld: InvoiceInclVat. Beträge inklusiv MwSt <caption=Inklusive MwSt> <fielduse=edit> <prompt=Inklusive MwSt> <sort=86>")>
    <Display(Name:="Inklusive MwSt", Description:="Beträge inklusiv MwSt", ShortName:="Inklusive MwSt",
        Prompt:="Inklusive MwSt", Order:=86, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceInclVat", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property InvoiceInclVat As Boolean
        Get
            ' False fallback, so amounts read as excluding VAT unless the flag is set.
            Return GetRowValue(Of Boolean)("InvoiceInclVat", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("InvoiceInclVat", value)
        End Set
    End Property

    ''' <summary>
    ''' True places the address on the right of the document and False on the left, per the
    ''' description; the property name is used as it stands, misspelling included, and it also names
    ''' the column.
    ''' </summary>
    <DisplayName("Adress Posiotion")>
    <Description("Feld: AdressPostionRight. Adresspostion left or right <caption=Adress Posiotion> <fielduse=edit> <prompt=Adressposition auf Dokument link/rechts> <sort=87>")>
    <Display(Name:="Adress Posiotion", Description:="Adresspostion left or right", ShortName:="Adress Posiotion",
        Prompt:="Adressposition auf Dokument link/rechts", Order:=87, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdressPostionRight", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property AdressPostionRight As Boolean
        Get
            ' False fallback means a left-hand address when nothing is stored.
            Return GetRowValue(Of Boolean)("AdressPostionRight", False)
        End Get
        Set(value As Boolean)
            ' Renaming the property or the literal would break the link to the
            ' "AdressPostionRight" column, so the spelling must be kept in both.
            SetRowValue(Of Boolean)("AdressPostionRight", value)
        End Set
    End Property

    ''' <summary>
    ''' Participant account number for postal payment slips, limited to 25 characters; the three
    ''' SubscriberText properties that follow carry that participant's name, street and town, each
    ''' up to 50 characters.
    ''' </summary>
    <DisplayName("Teilnehmer PC-Konto")>
    <Description("Feld: SubscriberNumber. Subscribernumber by post <caption=Teilnehmer PC-Konto> <fielduse=edit> <prompt=PC-Konto nummer des Teilnehmers> <sort=88>")>
    <Display(Name:="Teilnehmer PC-Konto", Description:="Subscribernumber by post", ShortName:="Teilnehmer PC-Konto",
        Prompt:="PC-Konto nummer des Teilnehmers", Order:=88, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SubscriberNumber", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property SubscriberNumber As String
        Get
            ' Read without a fallback, so callers must handle Nothing before building slip text
            ' from it.
            Return GetRowValue(Of String)("SubscriberNumber")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SubscriberNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' Participant name, first of three text lines printed for the participant on the payment slip.
    ''' </summary>
    <DisplayName("Teilnehmer")>
    <Description("Feld: SubscriberText1. Teilnehmername <caption=Teilnehmer> <fielduse=edit> <prompt=Name des Teilnehmers> <sort=89>")>
    <Display(Name:="Teilnehmer", Description:="Teilnehmername", ShortName:="Teilnehmer",
        Prompt:="Name des Teilnehmers", Order:=89, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SubscriberText1", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True), Browsable(True)>
    Public Property SubscriberText1 As String
        Get
            ' Same column-name rule as elsewhere: this literal and FieldName "SubscriberText1"
            ' must match.
            Return GetRowValue(Of String)("SubscriberText1")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SubscriberText1", value)
        End Set
    End Property

    ''' <summary>
    ''' Participant street, second text line, 50-character metadata limit.
    ''' </summary>
    <DisplayName("Teilnehmer Strasse")>
    <Description("Feld: SubscriberText2. TeilnehmerStreet <caption=Teilnehmer Strasse> <fielduse=edit> <prompt=Strasse des Teilnehmers> <sort=90>")>
    <Display(Name:="Teilnehmer Strasse", Description:="TeilnehmerStreet", ShortName:="Teilnehmer Strasse",
        Prompt:="Strasse des Teilnehmers", Order:=90, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SubscriberText2", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True), Browsable(True)>
    Public Property SubscriberText2 As String
        Get
            Return GetRowValue(Of String)("SubscriberText2")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SubscriberText2", value)
        End Set
    End Property

    ''' <summary>
    ''' Participant town, per the caption and prompt, third text line with the same 50-character
    ''' limit.
    ''' </summary>
    <DisplayName("Teilnehmer Ort")>
    <Description("Feld: SubscriberText3. TeilnehmerStreet <caption=Teilnehmer Ort> <fielduse=edit> <prompt=Ort des Teilnehmers> <sort=91>")>
    <Display(Name:="Teilnehmer Ort", Description:="TeilnehmerStreet", ShortName:="Teilnehmer Ort",
        Prompt:="Ort des Teilnehmers", Order:=91, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SubscriberText3", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True), Browsable(True)>
    Public Property SubscriberText3 As String
        Get
            ' Read without a fallback like the other text lines.
            Return GetRowValue(Of String)("SubscriberText3")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SubscriberText3", value)
        End Set
    End Property

    ''' <summary>
    ''' Customer number at the bank, stored as a string of up to 25 characters so leading zeros and
    ''' non-digit characters survive.
    ''' </summary>
    <DisplayName("Kundenummer Bank")>
    <Description("Feld: BankAttnNbr. Kundennummer Bank <caption=Kundenummer Bank> <fielduse=edit> <prompt=Teilnehmernummer der Bank> <sort=92>")>
    <Display(Name:="Kundenummer Bank", Description:="Kundennummer Bank", ShortName:="Kundenummer Bank",
        Prompt:="Teilnehmernummer der Bank", Order:=92, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="BankAttnNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property BankAttnNbr As String
        Get
            Return GetRowValue(Of String)("BankAttnNbr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("BankAttnNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Number of digits the invoice number takes up inside the ESR reference, per the prompt;
    ''' nullable and not range-checked here.
    ''' </summary>
    <DisplayName("Länge Rechnungsnummer")>
    <Description("Feld: InvLength. Length of invoice Nbr <caption=Länge Rechnungsnummer> <fielduse=edit> <prompt=Länge der Rechnungsnummer in ESR Referenz> <sort=93>")>
    <Display(Name:="Länge Rechnungsnummer", Description:="Length of invoice Nbr", ShortName:="Länge Rechnungsnummer",
        Prompt:="Länge der Rechnungsnummer in ESR Referenz", Order:=93, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvLength", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property InvLength As Integer?
        Get
            ' Returned as Integer?, so code composing the reference must decide what Nothing means
            ' before padding or cutting the invoice number.
            Return GetRowValue(Of Integer?)("InvLength")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvLength", value)
        End Set
    End Property

    ''' <summary>
    ''' Number of digits the customer number takes up inside the ESR reference; paired with
    ''' InvLength, but neither property checks that the two lengths fit together.
    ''' </summary>
    <DisplayName("Länge Adressnummer")>
    <Description("Feld: AdrLength. Length of Adr Nbr <caption=Länge Adressnummer> <fielduse=edit> <prompt=Länge der Kundenummer in ESR Referenz> <sort=94>")>
    <Display(Name:="Länge Adressnummer", Description:="Length of Adr Nbr", ShortName:="Länge Adressnummer",
        Prompt:="Länge der Kundenummer in ESR Referenz", Order:=94, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdrLength", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property AdrLength As Integer?
        Get
            ' Same nullable handling as InvLength: Nothing is passed back without a fallback.
            Return GetRowValue(Of Integer?)("AdrLength")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("AdrLength", value)
        End Set
    End Property

    ''' <summary>
    ''' Chooses the order of the two parts in the reference number: True puts the customer number
    ''' first, False puts the invoice number first, per the description.
    ''' </summary>
    <DisplayName("Kundennummer zuerst")>
    <Description("Feld: AdrNbrFirst. Kundennummer zuerst in Efenznummer ausgeben <caption=Kundennummer zuerst> <fielduse=edit> <prompt=Kundennummer zuerst in Efenznummer ausgeben> <sort=95>")>
    <Display(Name:="Kundennummer zuerst", Description:="Kundennummer zuerst in Efenznummer ausgeben", ShortName:="Kundennummer zuerst",
        Prompt:="Kundennummer zuerst in Efenznummer ausgeben", Order:=95, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdrNbrFirst", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property AdrNbrFirst As Boolean
        Get
            ' False fallback, so the invoice number comes first unless the flag is set.
            Return GetRowValue(Of Boolean)("AdrNbrFirst", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("AdrNbrFirst", value)
        End Set
    End Property

    ''' <summary>
    ''' Foreign key to the Key column of tblAddresses identifying the biller's address;
    ''' Editable(False), Browsable(False) and AutoGenerateField False keep it out of generated UI
    ''' and property grids, even though the metadata usage is Edit.
    ''' </summary>
    <DisplayName("Rechnungssteller")>
    <Description("Feld: BillerAddressKey. Key to adress table <caption=Rechnungssteller> <fielduse=edit> <prompt=Rechnungssteller> <sort=96>")>
    <Display(Name:="Rechnungssteller", Description:="Key to adress table", ShortName:="Rechnungssteller",
        Prompt:="Rechnungssteller", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="BillerAddressKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True,
         PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property BillerAddressKey As Guid?
        Get
            ' NameOf ties the column name to the property name, so renaming the property silently
            ' changes the column read here while FieldName in the attribute stays
            ' "BillerAddressKey".
            Return GetRowValue(Of Guid?)(NameOf(BillerAddressKey))
        End Get
        Set(value As Guid?)
            ' Besides the column name and new key, SetRowValue receives the name BillerAddress as
            ' a third argument, so the write is reported together with that related member.
            SetRowValue(Of Guid?)(NameOf(BillerAddressKey), value, NameOf(BillerAddress))
        End Set
    End Property
End Class
