' Represents one row of tblMarketingCodes as a DataRowObject. Each property maps to a named column
' through GetRowValue or SetRowValue, and the attributes supply captions, prompts, order and
' maximum lengths. The AdrToMktgs relation is created on first access and then cached. The
' validation and reference-data hooks all return True, so saving or deleting a marketing code runs
' no checks or cascades here.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data

<DisplayName("Marketingcodes"),
Description("Tabelle: tblMarketingCodes. coding of adress based on a marketingcode for filtering by mailins, etc."),
GridEditable(true),
EntityClassMetadata(TableName:="tblMarketingCodes", DataTableName:="MarketingCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class MarketingCode
    Inherits DataRowObject(Of Api.Address.AddressManager)

#Region "Constructor"

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Displays the Code value, which falls back to "" when the column is empty.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Code
    End Function

#End Region

#Region "Overrides"
    ''' <summary>
    ''' Accepts every row. The Required and MaxLength limits are not checked here.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Returning True lets deletion go ahead with no related AdrToMktgs rows handled here.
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

    <DisplayName("Adressen zu MKTG Code"),
     Browsable(False)>
    Public ReadOnly Property AdrToMktgs() As AdrToMktgs
        Get
            ' On the first read, builds an AdrToMktgs collection from the manager and this code,
            ' then stores it. Later reads return that same instance.
            If GetRelObject(Of AdrToMktgs)("AdrToMktgs") Is Nothing Then
                SetRelObject("AdrToMktgs", New AdrToMktgs(Manager, Me))
            End If
            Return GetRelObject(Of AdrToMktgs)("AdrToMktgs")
        End Get
    End Property

#End Region

#Region "Properties"
    <DisplayName("Key"),
    Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
    Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=false, AutoGenerateFilter:=false),
    EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=true, NoFilter:=true, IsPrimaryKey:=true),
    Editable(True),
	Browsable(false)> _
    Public ReadOnly Property Key() As System.Guid
        Get
            ' The primary key. It is hidden, read-only, and read with no default.
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

	''' <summary>
	''' Mandatory and at most 3 characters. Unlike MailCode.Code, it carries no IsUnique flag.
	''' </summary>
	<DisplayName("Marketingcode"),
	Description("Feld: Code. shortcode of marketing <caption=Marketingcode> <fielduse=mand> <prompt=Code für Marketing> <sort=2>"),
	Display(Name:="Marketingcode", Description:="shortcode of marketing", ShortName:="Marketingcode", Prompt:="Code für Marketing", Order:=2, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Code", Usage:=Usage.Mandatory, MaxLength:=3),
	Editable(true),
	Required,
	Browsable(true)> _
	Public Property Code() As String
		Get
			' The default "" is returned for an empty column.
			Return GetRowValue(Of System.String)("Code", "")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Code", value)
		End Set
	End Property
	<DisplayName("Bezeichnung"),
	Description("Feld: Desc. Beschreibung <caption=Bezeichnung> <fielduse=edit> <prompt=Beschreibung> <sort=3>"),
	Display(Name:="Bezeichnung", Description:="Beschreibung", ShortName:="Bezeichnung", Prompt:="Beschreibung", Order:=3, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=45),
	Editable(true),
	Browsable(true)> _
	Public Property Desc() As String
		Get
			' No default is given, so an empty column yields whatever GetRowValue returns without
			' one.
			Return GetRowValue(Of System.String)("Desc")
		End Get
		Set(ByVal value As System.String)
			SetRowValue(Of System.String)("Desc", value)
		End Set
	End Property
	<DisplayName("Aenderungsdatum"),
	Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>"),
	Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=5, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View),
	Editable(false),
	Browsable(true)> _
	Public ReadOnly Property DateEdited() As System.DateTime
		Get
			' Falls back to 1900-01-01 00:00:00 when the column holds no value.
			Return GetRowValue(Of System.DateTime)("DateEdited", New System.DateTime(1900, 1, 1, 0, 0, 0))
		End Get
	End Property
	<DisplayName("Erfasser"),
	Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>"),
	Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=6, AutoGenerateField:=true, AutoGenerateFilter:=true),
	EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25),
	Editable(false),
	Browsable(true)> _
	Public ReadOnly Property UserEdited() As String
		Get
			' Falls back to "sys" when the column holds no value.
			Return GetRowValue(Of System.String)("UserEdited", "sys")
		End Get
	End Property
	''' <summary>
	''' Marked obsolete with a warning only. It returns the same object as Manager.
	''' </summary>
	<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
		"Please use the ""Manager"" property from now on!", False),
		Browsable(False),
		[ReadOnly](True)> _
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
    Public ReadOnly Property Myself() As MarketingCode
        Get
            Return Me
        End Get
    End Property

End Class
