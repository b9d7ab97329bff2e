' Represents one row of the tblVeVaCodes coding table: a unique code, a description, a dangerous
' flag, notes and a country field, each read and written through the base row object's GetRowValue
' and SetRowValue. The class metadata turns grid editing off and sorts by Code by default. The
' Parts property links the code to the parts that carry it, using Code itself as the join value
' rather than the Guid key, and caches that list as a related object. The validation and
' reference-data hooks all return True, so save and delete need nothing extra from this class.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal


''' <summary>
''' Tabelle: tblVeVaCodes 
''' Coding table for VeVa Codes
''' </summary>
<DisplayName("VEVA-Codes")> _
<Description("Tabelle: tblVeVaCodes. Coding table for VeVa Codes")> _
<Ixtelix.Data.GridEditableAttribute(False)> _
<EntityClassMetadata(TableName:="tblVeVaCodes", _
                     DataTableName:="VeVaCodes", _
                     ConflictOption:=System.Data.ConflictOption.OverwriteChanges, _
                     FilteringOnServer:=True, _
                     DefaultSort:="Code")> _
Public Class VeVaCode
  Inherits Ixtelix.Data.DataRowObject(Of PartsManager)

  <DisplayName("Artikelstamm")> _
  <Browsable(False)> _
  Public ReadOnly Property Parts As Parts
    Get
      ' On first access a Parts list is built through the VeVaCode overload, whose filter matches
      ' VEVANr against this row's Code at that moment. Because the list is then cached under
      ' "Parts", later changes to Code do not rebuild its filter.
      If Me.GetRelObject(Of Parts)("Parts") Is Nothing Then
        Me.SetRelObject("Parts", New Parts(Manager, Me))
      End If
      Return Me.GetRelObject(Of Parts)("Parts")
    End Get
  End Property

  <DisplayName("Key")> _
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
  <Editable(True)> _
  <Browsable(False)> _
  Public ReadOnly Property Key As Guid
    Get
      Return Me.GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("VeVa Code")> _
  <Description("Feld: Code. Number against VEVA Table <caption=VeVa Code> <fielduse=mand> <prompt=VeVa code eingeben> <sort=2>")> _
  <Display(Name:="VeVa Code", Description:="Number against VEVA Table", ShortName:="VeVa Code", Prompt:="VeVa code eingeben", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Code", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=25, IsUnique:=True)> _
  <Editable(True)> _
  <Required()> _
  <Browsable(True)> _
  Public Property Code As String
    Get
      ' Code is marked unique with at most 25 characters. ToString and the parts filter both use
      ' it, so an unset code reads as the "" fallback in both places.
      Return Me.GetRowValue(Of String)("Code", "")
    End Get
    Set(ByVal value As String)
      ' Parts inserted into a list built for this code read Code at insert time and copy it into
      ' VEVANr, so a changed code applies to later inserts.
      Me.SetRowValue(Of String)("Code", value)
    End Set
  End Property

  <DisplayName("Bezeichnung")> _
  <Description("Feld: Desc. <caption=Bezeichnung> <fielduse=mand> <prompt=Bezeichnung des VeVa Codes> <sort=3>")> _
  <Display(Name:="Bezeichnung", ShortName:="Bezeichnung", Prompt:="Bezeichnung des VeVa Codes", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=300)> _
  <Editable(True)> _
  <Required()> _
  <Browsable(True)> _
  Public Property Desc As String
    Get
      ' Unlike Code, Desc has no fallback here, yet it reads as "" on a new row too.
      Return Me.GetRowValue(Of String)("Desc")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue(Of String)("Desc", value)
    End Set
  End Property

  <DisplayName("Gefahrenklasse")> _
  <Description("Feld: Dangerous. True if dasngerus waste <caption=Gefahrenklasse> <fielduse=edit> <prompt=Gefahrenklasse> <sort=4>")> _
  <Display(Name:="Gefahrenklasse", Description:="True if dasngerus waste", ShortName:="Gefahrenklasse", Prompt:="Gefahrenklasse", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Dangerous", Usage:=Ixtelix.Data.Usage.Edit)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property Dangerous As Boolean
    Get
      ' An unset flag falls back to False, so a code counts as not dangerous until it is set.
      Return Me.GetRowValue(Of Boolean)("Dangerous", False)
    End Get
    Set(ByVal value As Boolean)
      Me.SetRowValue(Of Boolean)("Dangerous", value)
    End Set
  End Property

  <DisplayName("Bemerkungen")> _
  <Description("Feld: Notes. Notes on waste <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkung zum VeVa> <sort=5>")> _
  <Display(Name:="Bemerkungen", Description:="Notes on waste", ShortName:="Bemerkungen", Prompt:="Bemerkung zum VeVa", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Notes", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=2000)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property Notes As String
    Get
      ' Unlike Code and Dangerous, Notes is read with no fallback argument.
      Return Me.GetRowValue(Of String)("Notes")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue(Of String)("Notes", value)
    End Set
  End Property

  <DisplayName("Land")> _
  <Description("Feld: Country. Against ISO Code <caption=Land> <fielduse=edit> <prompt=Land> <sort=6>")> _
  <Display(Name:="Land", Description:="Against ISO Code", ShortName:="Land", Prompt:="Land", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Country", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=3)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property Country As String
    Get
      ' Country allows at most three characters and, like Notes, is read with no fallback
      ' argument.
      Return Me.GetRowValue(Of String)("Country")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue(Of String)("Country", value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum")> _
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>")> _
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' The read-only edit date falls back to a fixed early date when the row holds none.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <DisplayName("Erfasser")> _
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>")> _
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public ReadOnly Property UserEdited As String
    Get
      ' "sys" is the fallback editor name for a row with no recorded user.
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  <Browsable(False)> _
  <[ReadOnly](True)> _
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
            "Please use the ""Manager"" property from now on!", False)> _
  Public ReadOnly Property PartsManager As PartsManager
    Get
      ' Kept as an alias of Manager. The False argument to Obsolete makes its use a compiler
      ' warning, not an error.
      Return Manager
    End Get
  End Property

  <Browsable(True)> _
  <[ReadOnly](True)> _
  Public ReadOnly Property Myself As VeVaCode
    Get
      ' Returns the row itself. Because it is browsable, bindings can reach the whole object as a
      ' property value.
      Return Me
    End Get
  End Property

  Public Overrides Function ToString() As String
    ' The code, not the description, is the display text.
    Return Code
  End Function

#Region " Constructors & Initialization "

#End Region

#Region " Validating "

  ''' <summary>
  ''' No row-level checks run here. The declared constraints are the Required, MaxLength and
  ''' IsUnique metadata on the properties.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

#End Region

#Region " Data Management "

  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#End Region

End Class
