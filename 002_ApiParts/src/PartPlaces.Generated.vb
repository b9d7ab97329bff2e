' Represents one row of tblPartsPlaces, reading and writing each column through the base row
' object's GetRowValue and SetRowValue, mostly with a fallback value supplied. The attributes feed
' captions, display order, usage and the primary-key flag to the data layer and to bound views.
' The Parts property builds a Parts list filtered to this place's key only when it is first
' needed, then caches it as a related object so later reads reuse it. The validation and
' reference-data hooks all return True, so save and delete go ahead with no extra checks or child
' handling from this class.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
''' <summary>
''' Tabelle: tblPartsPlaces 
''' Partsplace (Place of stock)
''' </summary>
<DisplayName("Lagerorte")> _
<Description("Tabelle: tblPartsPlaces. Partsplace (Place of stock)")> _
<Ixtelix.Data.GridEditable(True)> _
<EntityClassMetadata(TableName:="tblPartsPlaces", _
                     DataTableName:="PartsPlaces", _
                     ConflictOption:=System.Data.ConflictOption.OverwriteChanges, _
                     FilteringOnServer:=True)> _
Public Class PartPlace
  Inherits Ixtelix.Data.DataRowObject(Of PartsManager)

  <DisplayName("Artikelstamm")> _
  <Browsable(False)> _
  Public ReadOnly Property Parts As Parts
    Get
      ' The related list is stored under the name "Parts" and is created only when none is cached
      ' yet. New Parts(Manager, Me) picks the PartPlace overload, which filters on PartPlaceKey
      ' and stamps that key onto parts inserted into the list.
      If Me.GetRelObject(Of Parts)("Parts") Is Nothing Then
        Me.SetRelObject("Parts", New Parts(Manager, Me))
      End If
      ' Reads the list back from the cache instead of keeping a local reference, so the caller
      ' gets the stored instance.
      Return Me.GetRelObject(Of Parts)("Parts")
    End Get
  End Property

  <DisplayName("Key")> _
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <sort=1>")> _
  <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
  <Editable(True)> _
  <Browsable(False)> _
  Public ReadOnly Property Key As Guid
    Get
      Return Me.GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Lagerort")> _
  <Description("Feld: PlaceDesc. Description of place <caption=Lagerort> <fielduse=mand> <prompt=Key> <sort=2>")> _
  <Display(Name:="Lagerort", Description:="Description of place", ShortName:="Lagerort", Prompt:="Key", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="PlaceDesc", Usage:=Ixtelix.Data.Usage.Mandatory, MaxLength:=2000)> _
  <Editable(True)> _
  <Required()> _
  <Browsable(True)> _
  Public Property PlaceDesc As String
    Get
      ' Passes "" as the fallback for an unset description; ToString returns this value directly.
      Return Me.GetRowValue(Of String)("PlaceDesc", "")
    End Get
    Set(ByVal value As String)
      Me.SetRowValue(Of String)("PlaceDesc", value)
    End Set
  End Property

  <DisplayName("Erfassungsdatum")> _
  <Description("Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=view> <prompt=Erfassungsdatum> <sort=4>")> _
  <Display(Name:="Erfassungsdatum", ShortName:="Erfassungsdatum", Prompt:="Erfassungsdatum", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public ReadOnly Property DateEdited As DateTime
    Get
      ' A fixed early date is the fallback for an unset edit date. The property is read-only here,
      ' so the value comes from the stored row.
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  <DisplayName("Erfasser")> _
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=> <sort=5>")> _
  <Display(Name:="Erfasser", ShortName:="Erfasser", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public ReadOnly Property UserEdited As String
    Get
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Kept as an alias of Manager. The False argument to Obsolete makes its use a compiler warning,
  ''' not an error.
  ''' </summary>
  <Browsable(False)> _
  <[ReadOnly](True)> _
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
            "Please use the ""Manager"" property from now on!", False)> _
  Public ReadOnly Property PartsManager As PartsManager
    Get
      Return Manager
    End Get
  End Property

  <Browsable(True)> _
  <[ReadOnly](True)> _
  Public ReadOnly Property Myself As PartPlace
    Get
      Return Me
    End Get
  End Property

  ''' <summary>
  ''' The description itself is the display text, so a place with an unset description shows the ""
  ''' fallback.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return PlaceDesc
  End Function


#Region " Constructors & Initialization "

#End Region

#Region " Validating "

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
