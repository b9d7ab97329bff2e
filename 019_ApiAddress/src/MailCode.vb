' Represents one row of tblMailCodes as a DataRowObject. Each property reads or writes a named
' column through GetRowValue or SetRowValue, and the attributes give captions, order, maximum
' lengths and key or unique flags. The ContactToMailcodes relation is created on first access and
' then cached, scoped to this mail code so that link rows added to it receive its key. The
' validation and reference-data hooks all return True, so saving or deleting a mail code does no
' extra work here.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data

<DisplayName("Mailing Codes"),
Description("Tabelle: tblMailCodes. <caption=Mailing Codes> <grid=1> <tableuse=edit>"),
GridEditable(true),
EntityClassMetadata(TableName:="tblMailCodes", DataTableName:="MailCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class MailCode
    Inherits DataRowObject(Of Api.Address.AddressManager)

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Shows the Code value. The Code getter falls back to "" when the column has no value.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Code
    End Function
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Accepts every row. The Required and MaxLength attributes are not checked in this method.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returning True lets deletion go ahead with no related rows handled here.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returning True lets saving go ahead with no related rows written here.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

#Region "RelObjects"

    <DisplayName("Mailcoderelation"),
    Browsable(False)>
    Public ReadOnly Property ContactToMailcodes() As ContactToMailcodes
        Get
            ' On the first read, builds a ContactToMailcodes subset filtered on this mail code's
            ' Key and stores it as a relation object. Later reads return the stored instance, so
            ' items added to it are kept across accesses.
            If GetRelObject(Of ContactToMailcodes)("ContactToMailcodes") Is Nothing Then
                SetRelObject("ContactToMailcodes", New ContactToMailcodes(Manager, Me))
            End If
            Return GetRelObject(Of ContactToMailcodes)("ContactToMailcodes")
        End Get
    End Property

#End Region

#Region "Properties"

    ''' <summary>
    ''' The primary key. It is read-only here, and GetRowValue is called with no default value.
    ''' </summary>
    <DisplayName("Key"),
    Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
    Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=false, AutoGenerateFilter:=false),
    EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=true, NoFilter:=true, IsPrimaryKey:=true),
    Editable(True),
	Browsable(false)>
    Public ReadOnly Property Key() As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

	''' <summary>
	''' Mandatory and at most 3 characters. IsUnique marks it as the unique key that
	''' MailCodes.ItemByUk searches on.
	''' </summary>
	<DisplayName("Mailcode"),
	Description("Feld: Code. <caption=Mailcode> <fielduse=mand> <prompt=Mailcode> <sort=2>"),
	Display(Name:="Mailcode", ShortName:="Mailcode", Prompt:="Mailcode", Order:=2, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Code", Usage:=Usage.Mandatory, MaxLength:=3, IsUnique:=true),
	Editable(true),
	Required,
	Browsable(true)>
	Public Property Code() As String
		Get
			' The default "" is returned when the column holds no value.
			Return GetRowValue(Of System.String)("Code", "")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Code", value)
		End Set
	End Property
	<DisplayName("Beschreibung"),
	Description("Feld: Desc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Mailcodes> <sort=3>"),
	Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung des Mailcodes", Order:=3, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=50),
	Editable(true),
	Browsable(true)>
	Public Property Desc() As String
		Get
			' Unlike Code, no default is given, so an empty column yields whatever GetRowValue
			' returns without one.
			Return GetRowValue(Of System.String)("Desc")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Desc", value)
		End Set
	End Property
	<DisplayName("Mailcodetyp"),
	Description("Feld: Mailcodetyp. <caption=Mailcodetyp> <fielduse=edit> <prompt=Typisierung des Mailcode> <sort=4>"),
	Display(Name:="Mailcodetyp", ShortName:="Mailcodetyp", Prompt:="Typisierung des Mailcode", Order:=4, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Mailcodetyp", Usage:=Usage.Edit, MaxLength:=35),
	Editable(true),
	Browsable(true)>
	Public Property Mailcodetyp() As String
		Get
			Return GetRowValue(Of System.String)("Mailcodetyp")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Mailcodetyp", value)
		End Set
	End Property
	<DisplayName("Bemerkung"),
	Description("Feld: Notes. <caption=Bemerkung> <fielduse=edit> <prompt=Erläuterung> <sort=5>"),
	Display(Name:="Bemerkung", ShortName:="Bemerkung", Prompt:="Erläuterung", Order:=5, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=250),
	Editable(true),
	Browsable(true)>
	Public Property Notes() As String
		Get
			Return GetRowValue(Of System.String)("Notes")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Notes", value)
		End Set
	End Property
	<DisplayName("Aenderungsdatum"),
	Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>"),
	Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
	Editable(false),
	Browsable(true)>
	Public ReadOnly Property DateEdited() As System.DateTime
		Get
			' When the column holds no value, 1900-01-01 00:00:00 is returned.
			Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property
	<DisplayName("Erfasser"),
	Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>"),
	Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
	Editable(false),
	Browsable(true)>
	Public ReadOnly Property UserEdited() As String
		Get
			' When the column holds no value, "sys" is returned.
			Return GetRowValue(Of System.String)("UserEdited", "sys")
		End Get
	End Property
	''' <summary>
	''' The False argument makes the compiler give a warning, not an error. The property returns the
	''' same object as Manager.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
		"Please use the ""Manager"" property from now on!", False),
		Browsable(False),
		[ReadOnly](True)>
	Public ReadOnly Property AddressManager() As Api.Address.AddressManager
		Get
			Return Manager
		End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the row object itself as a browsable, read-only property.
    ''' </summary>
    <Browsable(True),
    [ReadOnly](True)>
    Public ReadOnly Property Myself() As MailCode
        Get
            Return Me
        End Get
    End Property

End Class
