' Maps one row of the tblCompanies table onto a typed Company entity. Each column property reads
' through GetRowValue, mostly with a fallback default, and writes through SetRowValue, while the
' attributes supply table name, captions, order, lengths and usage flags to whatever builds grids
' and filters from metadata. Beyond plain columns, the class derives a test-environment label,
' computes the next financial period start from its related FinYears collection, checks that the
' first company name is filled in, and exposes part of its data through the IUMRow interface.
' FinYears is created lazily on first access and then kept as a related object of the row.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Class-level metadata names the database table and data table, asks for
''' ConflictOption.OverwriteChanges from System.Data, requests server-side filtering and sorts by
''' CompanyNr by default.
''' </summary>
<DisplayName("Mandanten")>
<Description("Tabelle: tblCompanies. Table of definition of mandanten")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblCompanies", DataTableName:="Companies",
                 ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                 FilteringOnServer:=True, defaultSort:="CompanyNr")>
Public Class Company
    Inherits DataRowObject(Of BaseDataManager)
    Implements Ixtelix.UserManagement.Api.IUMRow

#Region "Constructors based on DataRow object"
    ''' <summary>
    ''' Does no work of its own; binding to a row and a manager is left to the base class.
    ''' </summary>
    Public Sub New()
    End Sub

#End Region
#Region "Public Properties"

    ''' <summary>
    ''' Derived label with no column of its own; change notifications for it come from the
    ''' OnPropertyChanged override below.
    ''' </summary>
    Public ReadOnly Property TestEnvironInfo As String
        Get
            ' Null, empty and whitespace-only text all fall back to the fixed label, so a
            ' TestEnvironText of "   " yields "DEMO Mandant"; any other text is returned
            ' unchanged, surrounding spaces included.
            If String.IsNullOrWhiteSpace(Me.TestEnvironText) Then
                Return "DEMO Mandant"
            End If
            Return Me.TestEnvironText
        End Get
    End Property

#End Region
#Region "Methods"
    ''' <summary>
    ''' Only the year part of the last end date is used, so the result is always a January 1.
    ''' </summary>
    Public Function GetNextFinPeriodStart() As Date
        ' Takes the saved financial year with the latest DateEnd; entries still marked IsNew are
        ' skipped, so an unsaved year being typed in does not move the result.
        Dim fin = (From itm In Me.FinYears Where Not itm.IsNew Order By itm.DateEnd Descending).FirstOrDefault
        If fin Is Nothing Then
            ' With no saved financial years, the start is January 1 of the current local year,
            ' taken from Now.
            Return New Date(DateAndTime.Year(Now), 1, 1)
        End If

        ' A last DateEnd in year Y gives January 1 of Y+1 whether that end falls in June or
        ' December, so a financial year that does not end in December still yields a January
        ' start.
        Return New Date(fin.DateEnd.Year + 1, 1, 1)
    End Function
#End Region
#Region "OnPropertyChanged"
    ''' <summary>
    ''' Bubbles PropertyChanged events for given property name.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        ' Adds a notification for a derived property before the original one is passed on.
        Select Case propertyName
            Case NameOf(TestEnvironText)
                ' A change of TestEnvironText also announces TestEnvironInfo so bound views
                ' refresh the label; the nested call re-enters this override with a name that
                ' matches no case, so exactly one extra notification is raised.
                OnPropertyChanged(NameOf(TestEnvironInfo))

        End Select
        ' The base call runs for every name, after any derived notification, so TestEnvironInfo is
        ' announced before TestEnvironText itself.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

#End Region
#Region "Validate"
    ''' <summary>
    ''' Used wherever the entity is shown as text, such as in lists.
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Returns the first company name; its getter supplies "" as fallback, so an empty column
        ' gives an empty string.
        Return Me.CompanyName1
    End Function

    ''' <summary>
    ''' Only CompanyName1 is checked; every other column passes, whatever it holds.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim result = True
        ' Whitespace-only names count as missing, even though a single space would satisfy a plain
        ' length check.
        If String.IsNullOrWhiteSpace(Me.CompanyName1) Then
            ' Attaches the localized message to the CompanyName1 column so the error can be shown
            ' at that field, then marks the whole result invalid.
            Me.SetColumnError(Base.BaseStrings.MsgTxtCompanyNameRrequired, NameOf(CompanyName1))
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Reports success without touching related data; FinYears entries are not deleted through this
    ''' override.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without saving related data; changes in FinYears are not persisted through
    ''' this override.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

#Region "Implementation of UserManagement Interfaces"


#Region " ContactAccess "


    ''' <summary>
    ''' Private explicit implementation, so the interface key is reachable only through IUMRow while
    ''' the public Key property stays unchanged.
    ''' </summary>
    Private ReadOnly Property IUMRow_Key As Guid Implements Ixtelix.UserManagement.Api.IUMRow.Key
        Get
            Return Me.Key
        End Get
    End Property

    ''' <summary>
    ''' CompanyNr serves as the interface row number; an empty column yields 0 through the getter's
    ''' default.
    ''' </summary>
    Public ReadOnly Property UMRowNbr As Integer Implements Ixtelix.UserManagement.Api.IUMRow.UMRowNbr
        Get
            Return Me.CompanyNr
        End Get
    End Property

    ''' <summary>
    ''' The interface row name is CompanyName1, so it is "" rather than Nothing when unset.
    ''' </summary>
    Public ReadOnly Property UMRowName As String Implements Ixtelix.UserManagement.Api.IUMRow.UMRowName
        Get
            Return Me.CompanyName1
        End Get
    End Property

    ''' <summary>
    ''' No contact key is supplied; callers through IUMRow always receive Guid.Empty.
    ''' </summary>
    Public ReadOnly Property ContactKey As Guid Implements Ixtelix.UserManagement.Api.IUMRow.ContactKey
        Get
            Return Guid.Empty
        End Get
    End Property

    ''' <summary>
    ''' Held only in this field, not in a row column, so the selection is never saved and starts as
    ''' False on each new instance.
    ''' </summary>
    Private _IsSelectedCompany As Boolean
    Public Property IsSelectedCompany As Boolean Implements Ixtelix.UserManagement.Api.IUMRow.IsSelectedCompany
        Get
            Return _IsSelectedCompany
        End Get
        Set(value As Boolean)
            ' Equal values return early; neither branch raises a change notification, so bindings
            ' are not told of a new selection.
            If value.Equals(_IsSelectedCompany) Then Return
            _IsSelectedCompany = value
        End Set
    End Property

    ''' <summary>
    ''' Access is fixed at None for this entity.
    ''' </summary>
    Public Property Access As Ixtelix.UserManagement.Api.AccessType Implements Ixtelix.UserManagement.Api.IUMRow.Access
        Get
            ' The empty setter discards every assigned value, so writes through the interface have
            ' no effect on this getter.
            Return Ixtelix.UserManagement.Api.AccessType.None
        End Get
        Set(value As Ixtelix.UserManagement.Api.AccessType)
        End Set
    End Property

    ''' <summary>
    ''' Private explicit implementation that turns the nullable column into a plain Date.
    ''' </summary>
    Private ReadOnly Property IUMRow_DateEdited As Date Implements Ixtelix.UserManagement.Api.IUMRow.DateEdited
        Get
            ' A null DateEdited becomes the Date default value, DateTime.MinValue, because the
            ' interface expects a non-nullable Date.
            Return Me.DateEdited.GetValueOrDefault
        End Get
    End Property

    ''' <summary>
    ''' Private explicit implementation passing the column value through.
    ''' </summary>
    Private ReadOnly Property IUMRow_UserEdited As String Implements Ixtelix.UserManagement.Api.IUMRow.UserEdited
        Get
            ' Returns "" rather than Nothing when the column is empty, because of the UserEdited
            ' getter's default.
            Return Me.UserEdited
        End Get
    End Property

#End Region

#End Region
#Region "Properties from Table"
    ''' <summary>
    ''' Hidden from property grids; it is a related collection, not a column.
    ''' </summary>
    <DisplayName("Geschäftsjahre")>
    <Browsable(False)>
    Public ReadOnly Property FinYears As FinYears
        Get
            ' The first access creates the collection with this entity's Manager and the row
            ' itself as parent, then stores it as a related object.
            If Me.GetRelObject(Of FinYears)(NameOf(FinYears)) Is Nothing Then
                Me.SetRelObject(NameOf(FinYears), New FinYears(Me.Manager, Me))
            End If
            ' Reads back the stored instance, so repeated calls share one FinYears collection and
            ' any unsaved entries in it.
            Return Me.GetRelObject(Of FinYears)(NameOf(FinYears))
        End Get
    End Property

    ''' <summary>
    ''' Primary key per metadata, hidden from search and filter; this class offers no setter for it.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return Me.GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

    ''' <summary>
    ''' Marked unique and hidden in the metadata; the setter accepts any integer, and no uniqueness
    ''' check is made in this class.
    ''' </summary>
    <DisplayName("Mandantennummer")>
    <Description("Feld: CompanyNr. <caption=Mandantennummer> <fielduse=hidden> <prompt=> <sort=2>")>
    <Display(Name:="Mandantennummer", ShortName:="Mandantennummer", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:=NameOf(CompanyNr), Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsUnique:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public Property CompanyNr As Integer
        Get
            ' An empty column reads as 0.
            Return Me.GetRowValue(Of Integer)(NameOf(CompanyNr), 0)
        End Get
        Set(value As Integer)
            Me.SetRowValue(Of Integer)(NameOf(CompanyNr), value)
        End Set
    End Property

    ''' <summary>
    ''' Mandatory with a maximum length of 50 per metadata; Validating adds its own whitespace check
    ''' on top of the Required attribute.
    ''' </summary>
    <DisplayName("Mandantenname 1")>
    <Description("Feld: CompanyName1. <caption=Mandantenname 1> <fielduse=mand> <prompt=Mandantenname> <sort=3>")>
    <Display(Name:="Mandantenname 1", ShortName:="Mandantenname 1", Prompt:="Mandantenname", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(CompanyName1), Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=50)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property CompanyName1 As String
        Get
            ' The "" fallback keeps ToString, UMRowName and Validating free of Nothing.
            Return Me.GetRowValue(Of String)(NameOf(CompanyName1), "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(CompanyName1), value)
        End Set
    End Property

    <DisplayName("Mandantenname 2")>
    <Description("Feld: CompanyName2. Comments <caption=Mandantenname 2> <fielduse=edit> <prompt=Mandantenname> <sort=4>")>
    <Display(Name:="Mandantenname 2", Description:="Comments", ShortName:="Mandantenname 2", Prompt:="Mandantenname", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(CompanyName2), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property CompanyName2 As String
        Get
            ' Unlike CompanyName1, no fallback is passed, so an empty column yields whatever
            ' GetRowValue returns without a default.
            Return Me.GetRowValue(Of String)(NameOf(CompanyName2))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(CompanyName2), value)
        End Set
    End Property

    ''' <summary>
    ''' The value goes to the row exactly as assigned; this class applies no transformation, and the
    ''' metadata limits it to 20 characters.
    ''' </summary>
    <DisplayName("Passwort")>
    <Description("Feld: CompanyPw. password crypted <caption=Passwort> <fielduse=edit> <prompt=Mandantenpasswort> <sort=5>")>
    <Display(Name:="Passwort", Description:="password crypted", ShortName:="Passwort", Prompt:="Mandantenpasswort", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(CompanyPw), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=20)>
    <Editable(True)>
    <Browsable(True)>
    Public Property CompanyPw As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(CompanyPw))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(CompanyPw), value)
        End Set
    End Property

    ''' <summary>
    ''' Mandatory flag read as False when the column is empty.
    ''' </summary>
    <DisplayName("Mehwertsteuerpflichtig")>
    <Description("Feld: USTIDMand. MWST mandatory <caption=Mehwertsteuerpflichtig> <fielduse=mand> <prompt=Mehrwertsteuerpflichtig> <sort=6>")>
    <Display(Name:="Mehwertsteuerpflichtig", Description:="MWST mandatory", ShortName:="Mehwertsteuerpflichtig", Prompt:="Mehrwertsteuerpflichtig", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(USTIDMand), Usage:=Ixtelix.Data.Usage.Mandatory)>
    <Editable(True)>
    <Required()>
    <Browsable(True)>
    Public Property USTIDMand As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(USTIDMand), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(Of Boolean)(NameOf(USTIDMand), value)
        End Set
    End Property

    ''' <summary>
    ''' USTID is a free string limited to 25 characters by metadata; nothing here ties it to the
    ''' USTIDMand flag.
    ''' </summary>
    <DisplayName("Mehrwertsteuer-ID")>
    <Description("Feld: USTID. <caption=Mehrwertsteuer-ID> <fielduse=edit> <prompt=MwSt. ID> <sort=7>")>
    <Display(Name:="Mehrwertsteuer-ID", ShortName:="Mehrwertsteuer-ID", Prompt:="MwSt. ID", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(USTID), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property USTID As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(USTID))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(USTID), value)
        End Set
    End Property

    ''' <summary>
    ''' This and the following address and contact columns are plain strings without defaults; their
    ''' MaxLength values are declared in metadata and are not enforced in the setters.
    ''' </summary>
    <DisplayName("Postfach")>
    <Description("Feld: POBox. <caption=Postfach> <fielduse=edit> <prompt=Postfach> <sort=8>")>
    <Display(Name:="Postfach", ShortName:="Postfach", Prompt:="Postfach", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(POBox), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property POBox As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(POBox))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(POBox), value)
        End Set
    End Property

    <DisplayName("trasse")>
    <Description("Feld: Street. <caption=trasse> <fielduse=edit> <prompt=Strasse> <sort=9>")>
    <Display(Name:="trasse", ShortName:="trasse", Prompt:="Strasse", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Street), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Street As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Street))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Street), value)
        End Set
    End Property

    <DisplayName("Postleitzahl")>
    <Description("Feld: ZIP. from ZIP Table <caption=Postleitzahl> <fielduse=edit> <prompt=Postleitzahl> <sort=10>")>
    <Display(Name:="Postleitzahl", Description:="from ZIP Table", ShortName:="Postleitzahl", Prompt:="Postleitzahl", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(ZIP), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ZIP As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(ZIP))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(ZIP), value)
        End Set
    End Property

    <DisplayName("Ort")>
    <Description("Feld: Place. from ZIP Table <caption=Ort> <fielduse=edit> <prompt=Ortschaft> <sort=11>")>
    <Display(Name:="Ort", Description:="from ZIP Table", ShortName:="Ort", Prompt:="Ortschaft", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Place), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Place As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Place))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Place), value)
        End Set
    End Property

    <DisplayName("Telefon")>
    <Description("Feld: Phone. <caption=Telefon> <fielduse=edit> <prompt=Telefon> <sort=12>")>
    <Display(Name:="Telefon", ShortName:="Telefon", Prompt:="Telefon", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Phone), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Phone As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Phone))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Phone), value)
        End Set
    End Property

    <DisplayName("Fax")>
    <Description("Feld: Fax. <caption=Fax> <fielduse=edit> <prompt=Fax> <sort=13>")>
    <Display(Name:="Fax", ShortName:="Fax", Prompt:="Fax", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Fax), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Fax As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Fax))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Fax), value)
        End Set
    End Property

    <DisplayName("Mobiletelefon")>
    <Description("Feld: Mobile. <caption=Mobiletelefon> <fielduse=edit> <prompt=Mobiltelefon> <sort=14>")>
    <Display(Name:="Mobiletelefon", ShortName:="Mobiletelefon", Prompt:="Mobiltelefon", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Mobile), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Mobile As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Mobile))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Mobile), value)
        End Set
    End Property

    <DisplayName("PostfachWebsite")>
    <Description("Feld: WebSite. <caption=PostfachWebsite> <fielduse=edit> <prompt=Homepage> <sort=15>")>
    <Display(Name:="PostfachWebsite", ShortName:="PostfachWebsite", Prompt:="Homepage", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(WebSite), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=100)>
    <Editable(True)>
    <Browsable(True)>
    Public Property WebSite As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(WebSite))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(WebSite), value)
        End Set
    End Property

    <DisplayName("Firmenmail")>
    <Description("Feld: Email. <caption=Firmenmail> <fielduse=edit> <prompt=Firmenmail> <sort=16>")>
    <Display(Name:="Firmenmail", ShortName:="Firmenmail", Prompt:="Firmenmail", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(Email), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property Email As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Email))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(Email), value)
        End Set
    End Property

    ''' <summary>
    ''' The logo has no typed property; it is read as a byte array through the base class by its
    ''' column name, given as a literal since no property exists for NameOf.
    ''' </summary>
    Public Function CompanyLogoRead() As Byte()
        Return Me.ReadBinaryData("CompanyLogo")
    End Function
    ''' <summary>
    ''' Passes the Boolean result of WriteBinaryData straight back, so callers must check it
    ''' themselves.
    ''' </summary>
    Public Function CompanyLogoWrite(binData As Byte()) As Boolean
        Return Me.WriteBinaryData("CompanyLogo", binData)
    End Function

    ''' <summary>
    ''' Flag read as False when the column is empty.
    ''' </summary>
    <DisplayName("Adresse rechts")>
    <Description("Feld: AdressPostionRight. <caption=Adresse rechts> <fielduse=edit> <prompt=Briefadresse rechts> <sort=18>")>
    <Display(Name:="Adresse rechts", ShortName:="Adresse rechts", Prompt:="Briefadresse rechts", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(AdressPostionRight), Usage:=Ixtelix.Data.Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property AdressPostionRight As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(AdressPostionRight), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(Of Boolean)(NameOf(AdressPostionRight), value)
        End Set
    End Property

    ''' <summary>
    ''' TestEnvironInfo does not consult this flag, so the label is produced even when TestEnviron
    ''' is False.
    ''' </summary>
    <DisplayName("Testumgebung")>
    <Description("Feld: TestEnviron. Flag to mark as testing environment <caption=Testumgebung> <fielduse=edit> <prompt=Testumgebung anzeigen> <sort=19>")>
    <Display(Name:="Testumgebung", Description:="Flag to mark as testing environment", ShortName:="Testumgebung", Prompt:="Testumgebung anzeigen", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(TestEnviron), Usage:=Ixtelix.Data.Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TestEnviron As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(TestEnviron), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(Of Boolean)(NameOf(TestEnviron), value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning this property also raises a notification for TestEnvironInfo through the
    ''' OnPropertyChanged override.
    ''' </summary>
    <DisplayName("Testname")>
    <Description("Feld: TestEnvironText. Text which should be shown at testing environment <caption=Testname> <fielduse=edit> <prompt=Name der Testumgebung> <sort=20>")>
    <Display(Name:="Testname", Description:="Text which should be shown at testing environment", ShortName:="Testname", Prompt:="Name der Testumgebung", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:=NameOf(TestEnvironText), Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property TestEnvironText As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(TestEnvironText))
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)(NameOf(TestEnvironText), value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable and read-only here, with no setter in this class; IUMRow_DateEdited maps a null to
    ''' DateTime.MinValue.
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=hidden> <prompt=Aenderungsdatum> <sort=21>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:=NameOf(DateEdited), Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date?
        Get
            Return Me.GetRowValue(Of Date?)(NameOf(DateEdited))
        End Get
    End Property

    ''' <summary>
    ''' Read-only with "" as the fallback; limited to 25 characters by metadata.
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=22>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:=NameOf(UserEdited), Usage:=Ixtelix.Data.Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(UserEdited), "")
        End Get
    End Property

    ''' <summary>
    ''' Marked obsolete with a warning only, since the False argument keeps the compiler from
    ''' treating use as an error; it returns the same Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property BaseDataManager As BaseDataManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the instance itself as a browsable property value, so a grid column or binding path
    ''' can point at the whole entity.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Company
        Get
            Return Me
        End Get
    End Property

#End Region
End Class
