' Represents one employee row from tblEmployees and exposes each column through the base class's
' GetRowValue and SetRowValue. Each foreign key comes as a pair: a hidden raw key property, and a
' browsable property that resolves the related row on first access and caches it under a relation
' name with SetRelObject. Contacts, countries and accounts are found through collections reached
' from Manager.Application, and employee types through Manager.EmpTypes. When ContactKey changes,
' OnPropertyChanged copies data from the contact into this row. Validating then requires a contact
' and checks that the contact and the employee number are not already used.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports Ixtelix.Data

<DisplayName("Angestelltendetails"), Description("Tabelle: tblEmployees. Table fpor additional infos for the base data of the employee in the adress table")>
<EntityClassMetadata(TableName:="tblEmployees", DataTableName:="Employees", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditable(False)>
Public Class Employee
    Inherits DataRowObject(Of BaseDataManager)

#Region "Property"

    ''' <summary>
    ''' Reading this property goes through Contact, so it can start the contact lookup; it returns
    ''' Nothing when no contact resolves.
    ''' </summary>
    Public ReadOnly Property EmployeeShortSign As String
        Get
            If Contact IsNot Nothing Then
                ' CObj makes the ShortSign access late-bound, so the member is looked up on the
                ' runtime object and fails at run time, not compile time, if that object has none.
                Return CObj(Contact).ShortSign
            End If
            Return Nothing
        End Get
    End Property

#Region "Columns"

    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True), Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Holds the raw contact key and is hidden from grids; the Contact property below shows the
    ''' resolved row under the same caption and column, and that pattern repeats for each foreign
    ''' key in this class.
    ''' </summary>
    <DisplayName("Kontakt"), Description("Feld: ContactKey. Key to Contact table <caption=Kontakt> <fielduse=edit> <prompt=Kontakt> <sort=2>")>
    <Display(Name:="Kontakt", Description:="Key to Contact table", ShortName:="Kontakt", Prompt:="Kontakt", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property ContactKey As Guid
        Get
            Return GetRowValue(Of Guid)("ContactKey")
        End Get
        Set(value As Guid)
            ' The third argument names the relation ("Contact") tied to this column, the same name
            ' the Contact getter uses for its cache.
            SetRowValue(Of Guid)("ContactKey", value, "Contact")
        End Set
    End Property

    <DisplayName("Kontakt"), Description("Feld: ContactKey. Key to Contact table <caption=Kontakt> <fielduse=edit> <prompt=Kontakt> <sort=2>")>
    <Display(Name:="Kontakt", Description:="Key to Contact table", ShortName:="Kontakt", Prompt:="Kontakt", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ContactKey", Usage:=Usage.Edit, NoSearch:=True, IsUnique:=True, IsForeignKey:=True, PkTableName:="tblContacts", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Contact As DataRowObject
        Get
            ' Lazy lookup: the contact is fetched only while the cache for "Contact" is empty.
            ' Each missing link in the Manager chain returns Nothing before anything is cached, so
            ' a later access tries again.
            If GetRelObject(Of DataRowObject)("Contact") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                ' If FindItem finds no contact for the key, the cache stays empty and the search
                ' runs again on every read of Contact.
                SetRelObject("Contact", Manager.Application.AddressManager.Contacts.FindItem("Key", ContactKey))
            End If
            ' The result is always read back from the relation cache, so both the fresh-lookup
            ' path and the cached path return through the same store.
            Return GetRelObject(Of DataRowObject)("Contact")
        End Get
    End Property

    <DisplayName("Angestelltennummer"), Description("Feld: EmployeeNr. <caption=Angestelltennummer> <fielduse=edit> <prompt=Nummer des Angestellten> <sort=3>")>
    <Display(Name:="Angestelltennummer", ShortName:="Angestelltennummer", Prompt:="Nummer des Angestellten", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmployeeNr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property EmployeeNr As String
        Get
            ' Unlike the other text columns, this getter passes an empty string as the second
            ' argument. ToString and Validating test the result with IsNullOrWhiteSpace.
            Return GetRowValue(Of String)("EmployeeNr", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("EmployeeNr", value)
        End Set
    End Property

    <DisplayName("Angestelltentyp"), Description("Feld: EmpTypeKey. Relation to Employeetype <caption=Angestelltentyp> <fielduse=edit> <prompt=Typ des Angestellten> <sort=4>")>
    <Display(Name:="Angestelltentyp", Description:="Relation to Employeetype", ShortName:="Angestelltentyp", Prompt:="Typ des Angestellten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="EmpTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblEmpTypes", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property EmpTypeKey As Guid?
        Get
            ' Nullable because an employee type is optional. When the key is Nothing, the EmpType
            ' lookup passes Nothing on to FindItem.
            Return GetRowValue(Of Guid?)("EmpTypeKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("EmpTypeKey", value, "EmpType")
        End Set
    End Property

    <DisplayName("Angestelltentyp"), Description("Feld: EmpTypeKey. Relation to Employeetype <caption=Angestelltentyp> <fielduse=edit> <prompt=Typ des Angestellten> <sort=4>")>
    <Display(Name:="Angestelltentyp", Description:="Relation to Employeetype", ShortName:="Angestelltentyp", Prompt:="Typ des Angestellten", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmpTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblEmpTypes", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property EmpType As EmpType
        Get
            ' Checks only Manager before the lookup, because the types collection hangs directly
            ' off the manager and not off Manager.Application. The result is typed EmpType, while
            ' the other relations here are plain DataRowObject.
            If GetRelObject(Of EmpType)("EmpType") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("EmpType", Manager.EmpTypes.FindItem("Key", EmpTypeKey))
            End If
            Return GetRelObject(Of EmpType)("EmpType")
        End Get
    End Property

    <DisplayName("Nationalität"), Description("Feld: NationalityKey. Nationality form country table <caption=Nationalität> <fielduse=edit> <prompt=Nationalität> <sort=5>")>
    <Display(Name:="Nationalität", Description:="Nationality form country table", ShortName:="Nationalität", Prompt:="Nationalität", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="NationalityKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property NationalityKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("NationalityKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("NationalityKey", value, "Nationality")
        End Set
    End Property

    <DisplayName("Nationalität"), Description("Feld: NationalityKey. Nationality form country table <caption=Nationalität> <fielduse=edit> <prompt=Nationalität> <sort=5>")>
    <Display(Name:="Nationalität", Description:="Nationality form country table", ShortName:="Nationalität", Prompt:="Nationalität", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="NationalityKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCountries", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Nationality As DataRowObject
        Get
            ' The nationality is looked up in the FinancialManager's Countries collection. It
            ' follows the same lazy, cache-once pattern as Contact, and every missing link in the
            ' chain returns Nothing.
            If GetRelObject(Of DataRowObject)("Nationality") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                SetRelObject("Nationality", Manager.Application.FinancialManager.Countries.FindItem("Key", NationalityKey))
            End If
            Return GetRelObject(Of DataRowObject)("Nationality")
        End Get
    End Property

    <DisplayName("Arbeitserlaubnis"), Description("Feld: WorkPermitType. Type of working permit <caption=Arbeitserlaubnis> <fielduse=edit> <prompt=Typ der Arbeitserlaubnis> <sort=6>")>
    <Display(Name:="Arbeitserlaubnis", Description:="Type of working permit", ShortName:="Arbeitserlaubnis", Prompt:="Typ der Arbeitserlaubnis", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="WorkPermitType", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property WorkPermitType As String
        Get
            Return GetRowValue(Of String)("WorkPermitType")
        End Get
        Set(value As String)
            SetRowValue(Of String)("WorkPermitType", value)
        End Set
    End Property

    <DisplayName("Anstellungsdatum"), Description("Feld: EntryDate. Entry date <caption=Anstellungsdatum> <fielduse=edit> <prompt=Datum der Anstellung> <sort=7>")>
    <Display(Name:="Anstellungsdatum", Description:="Entry date", ShortName:="Anstellungsdatum", Prompt:="Datum der Anstellung", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EntryDate", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property EntryDate As Date?
        Get
            Return GetRowValue(Of Date?)("EntryDate")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("EntryDate", value)
        End Set
    End Property

    <DisplayName("Austrittsdatum"), Description("Feld: ExitDate. Exit date <caption=Austrittsdatum> <fielduse=edit> <prompt=Datum des Austritts> <sort=8>")>
    <Display(Name:="Austrittsdatum", Description:="Exit date", ShortName:="Austrittsdatum", Prompt:="Datum des Austritts", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ExitDate", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property ExitDate As Date?
        Get
            Return GetRowValue(Of Date?)("ExitDate")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ExitDate", value)
        End Set
    End Property

    <DisplayName("Geburtsdatum"), Description("Feld: Birthdate. Birthdate <caption=Geburtsdatum> <fielduse=edit> <prompt=Geburtsdatum> <sort=9>")>
    <Display(Name:="Geburtsdatum", Description:="Birthdate", ShortName:="Geburtsdatum", Prompt:="Geburtsdatum", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Birthdate", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Birthdate As Date?
        Get
            Return GetRowValue(Of Date?)("Birthdate")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("Birthdate", value)
        End Set
    End Property

    <DisplayName("AHV Nummer"), Description("Feld: SocialsecNbr. <caption=AHV Nummer> <fielduse=edit> <prompt=AHV Nummer> <sort=10>")>
    <Display(Name:="AHV Nummer", ShortName:="AHV Nummer", Prompt:="AHV Nummer", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SocialsecNbr", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property SocialsecNbr As String
        Get
            Return GetRowValue(Of String)("SocialsecNbr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("SocialsecNbr", value)
        End Set
    End Property

    <DisplayName("Schlüsselnummer"), Description("Feld: KeyNumber. Key numer for company or car ?? <caption=Schlüsselnummer> <fielduse=edit> <prompt=Schlüsselnummer Fahrzeug/Firma> <sort=11>")>
    <Display(Name:="Schlüsselnummer", Description:="Key numer for company or car ??", ShortName:="Schlüsselnummer", Prompt:="Schlüsselnummer Fahrzeug/Firma", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="KeyNumber", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property KeyNumber As String
        Get
            Return GetRowValue(Of String)("KeyNumber")
        End Get
        Set(value As String)
            SetRowValue(Of String)("KeyNumber", value)
        End Set
    End Property

    ''' <summary>
    ''' AccKey and HomeCostCenterKey both point to tblAccounts, but each passes its own relation
    ''' name to SetRowValue, so the two resolved rows are cached separately.
    ''' </summary>
    <DisplayName("Aufwandskonto"), Description("Feld: AccKey. Key to account number <caption=Aufwandskonto> <fielduse=edit> <prompt=Kotonummer Aufwand> <sort=12>")>
    <Display(Name:="Aufwandskonto", Description:="Key to account number", ShortName:="Aufwandskonto", Prompt:="Kotonummer Aufwand", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AccKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property AccKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AccKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("AccKey", value, "Acc")
        End Set
    End Property

    <DisplayName("Aufwandskonto"), Description("Feld: AccKey. Key to account number <caption=Aufwandskonto> <fielduse=edit> <prompt=Kotonummer Aufwand> <sort=12>")>
    <Display(Name:="Aufwandskonto", Description:="Key to account number", ShortName:="Aufwandskonto", Prompt:="Kotonummer Aufwand", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AccKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Acc As DataRowObject
        Get
            ' The account is resolved from FinancialManager.Accounts and cached under "Acc".
            If GetRelObject(Of DataRowObject)("Acc") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                SetRelObject("Acc", Manager.Application.FinancialManager.Accounts.FindItem("Key", AccKey))
            End If
            Return GetRelObject(Of DataRowObject)("Acc")
        End Get
    End Property

    <DisplayName("Heimatkostenstelle"), Description("Feld: HomeCostCenterKey. Home costcenter Key to account number <caption=Heimatkostenstelle> <fielduse=edit> <prompt=Heimatkostenstelle> <sort=13>")>
    <Display(Name:="Heimatkostenstelle", Description:="Home costcenter Key to account number", ShortName:="Heimatkostenstelle", Prompt:="Heimatkostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="HomeCostCenterKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property HomeCostCenterKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("HomeCostCenterKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("HomeCostCenterKey", value, "HomeCostCenter")
        End Set
    End Property

    <DisplayName("Heimatkostenstelle"), Description("Feld: HomeCostCenterKey. Home costcenter Key to account number <caption=Heimatkostenstelle> <fielduse=edit> <prompt=Heimatkostenstelle> <sort=13>")>
    <Display(Name:="Heimatkostenstelle", Description:="Home costcenter Key to account number", ShortName:="Heimatkostenstelle", Prompt:="Heimatkostenstelle", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="HomeCostCenterKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property HomeCostCenter As DataRowObject
        Get
            ' Uses the same Accounts collection as Acc but caches under "HomeCostCenter", so the
            ' two accounts can differ without one overwriting the other's cached row.
            If GetRelObject(Of DataRowObject)("HomeCostCenter") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.FinancialManager Is Nothing Then Return Nothing
                SetRelObject("HomeCostCenter", Manager.Application.FinancialManager.Accounts.FindItem("Key", HomeCostCenterKey))
            End If
            Return GetRelObject(Of DataRowObject)("HomeCostCenter")
        End Get
    End Property

    <DisplayName("Beschreibung"), Description("Feld: Desc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=14>")>
    <Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
    <Editable(True), Browsable(True)>
    Public Property Desc As String
        Get
            Return GetRowValue(Of String)("Desc")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Desc", value)
        End Set
    End Property

    ''' <summary>
    ''' When ContactKey changes, this value is filled from the contact's ShortSign, but only while
    ''' it is blank.
    ''' </summary>
    <DisplayName("Kurzzeichen"), Description("Feld: EmpAbbrev. <caption=Kurzzeichen> <fielduse=edit> <prompt=<caption=Kürzel des Mitarbeiters> <sort=15>")>
    <Display(Name:="Kurzzeichen", ShortName:="Kurzzeichen", Prompt:="<caption=Kürzel des Mitarbeiters", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmpAbbrev", Usage:=Usage.Edit, MaxLength:=10)>
    <Editable(True), Browsable(True)>
    Public Property EmpAbbrev As String
        Get
            Return GetRowValue(Of String)("EmpAbbrev")
        End Get
        Set(value As String)
            SetRowValue(Of String)("EmpAbbrev", value)
        End Set
    End Property

    <DisplayName("Aktiv"), Description("Feld: Active. Mitarbeiter ist aktiv <caption=Aktiv> <fielduse=edit> <prompt=Mitarbeiter ist aktiv> <sort=16>")>
    <Display(Name:="Aktiv", Description:="Mitarbeiter ist aktiv", ShortName:="Aktiv", Prompt:="Mitarbeiter ist aktiv", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Active", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property Active As Boolean
        Get
            ' Passes True as the second argument, unlike the other getters here.
            Return GetRowValue(Of Boolean)("Active", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Active", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=18>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only here and marked Usage.View. The second argument is the fixed date
            ' 1900-01-01.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=19>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only audit column whose getter passes "sys" as the second argument; this class
            ' never sets it.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region


#Region "Helper Properties"

    ''' <summary>
    ''' Kept only as an alias of MyBase.Manager. The False argument makes callers get a compiler
    ''' warning rather than an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property BaseDataManager() As BaseDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the instance itself, so a browsable column or binding can point at the whole
    ''' Employee object, for example to show its ToString text.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As Employee
        Get
            Return Me
        End Get
    End Property

#End Region

#End Region

#Region "Methods"

#Region "Overrides"

    ''' <summary>
    ''' Builds the display text from the employee number and the contact. For example, number "E-17"
    ''' with contact text "Contact X" gives "E-17 - Contact X"; a blank number gives just "Contact
    ''' X"; with neither, the result is an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim output As New StringBuilder()
        If Not String.IsNullOrWhiteSpace(EmployeeNr) Then output.Append(EmployeeNr)
        If Contact IsNot Nothing Then
            ' The separator is added only when a number is already in the buffer, so the text
            ' never starts with " - ".
            If output.Length > 0 Then output.Append(" - ")
            output.Append(Contact.ToString())
        End If
        Return output.ToString()
    End Function

    ''' <summary>
    ''' Fills this row from the newly chosen contact before the base notification runs. Setting
    ''' Birthdate and EmpAbbrev here raises their own change notifications, which fall through the
    ''' Select without doing anything.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)

        Select Case propertyName

            Case "ContactKey"
                ' Contact is read at this point, so the copied values come from whatever row the
                ' Contact getter resolves when this notification fires.
                If Contact IsNot Nothing Then
                    With CObj(Contact)
                        ' The contact's birthdate is read late-bound and converted at run time to
                        ' Date?. It always replaces the employee's current birthdate.
                        Birthdate = CType(.Birthdate, Date?)
                        ' A manually entered abbreviation is kept; only a blank one is taken from
                        ' the contact's ShortSign.
                        If String.IsNullOrWhiteSpace(EmpAbbrev) Then EmpAbbrev = .ShortSign
                    End With
                End If

        End Select

        ' The base notification is called last, after the dependent fields have been updated for a
        ' ContactKey change.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Collects all problems in one pass instead of stopping at the first, so both ContactKey and
    ''' EmployeeNr can carry a column error at the same time. Returns False if any check failed.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean

        Dim output As Boolean = True

        ' For a Guid, Nothing compares equal to Guid.Empty, so a row whose contact was never set
        ' fails here.
        If ContactKey = Nothing Then
            output = False
            SetColumnError("Es muss einen Kontakt angegeben werden", "ContactKey")
        ElseIf Manager IsNot Nothing AndAlso Manager.Employees.Exists(ContactKey) Then
            output = False
            SetColumnError("Der ausgewählte Kontakt wurde schon einmal verwendet", "ContactKey")
        End If

        ' A blank employee number is allowed and never checked for duplicates. A non-blank one is
        ' checked against Manager.Employees only when a Manager is present.
        If Not String.IsNullOrWhiteSpace(EmployeeNr) AndAlso Manager IsNot Nothing AndAlso Manager.Employees.Exists(EmployeeNr) Then
            output = False
            SetColumnError("Die angegebene Nummer wurde schon einmal verwendet", "EmployeeNr")
        End If

        Return output

    End Function

    ''' <summary>
    ''' Returns True without touching any related rows. Contact, type, nationality and accounts are
    ''' only looked up from other collections, not held by this row.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True

    End Function

    ''' <summary>
    ''' Returns True with no extra saving, because the only related data this row holds are the key
    ''' columns already stored in the row itself.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

#End Region
End Class
