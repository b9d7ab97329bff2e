' Maps one row of the tblBarcodeTypes table onto a typed object whose properties read and write
' named columns through the inherited GetRowValue and SetRowValue calls. The attributes on the
' class and on each property give the table and column names, maximum lengths, display order and
' edit usage for the Ixtelix data layer and its UI. Reads of BarcodeName, Activ, DateEdited and
' UserEdited pass a second value to GetRowValue, while Key, BarcodeDesc and BType pass none. The
' three overridden hooks all return True at once, so validation, saving and deleting of reference
' data do no extra work for this type.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Common

<DisplayName("Barcodetypen"),
  DescriptionAttribute("Tabelle: tblBarcodeTypes. " &
                     "Tabel to keep all Barcodeteypes availeable and used in the System")>
<Ixtelix.Data.GridEditable(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblBarcodeTypes", DataTableName:="BarcodeTypes",
                               ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class BarcodeType
  Inherits Ixtelix.Data.DataRowObject(Of TechnicalDataManager)

  ''' <summary>
  ''' Returns the name column, so any display that falls back on ToString shows the barcode name
  ''' rather than the class name.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return BarcodeName
  End Function


  ''' <summary>
  ''' Accepts every row unconditionally; the MaxLength limits and the 1 or 2 meaning of BType in the
  ''' attributes are not checked here.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Reports success without deleting anything, since this type handles no dependent rows of its
  ''' own.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Reports success without saving anything beyond the row itself.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

#Region "TBL-Columns"

  ''' <summary>
  ''' Primary key column, hidden from grids, search and filters; the property has only a getter, so
  ''' the Guid cannot be assigned through this class.
  ''' </summary>
  <DisplayName("Key"),
      Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"),
      Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False),
      Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True),
      Editable(True), Browsable(False)>
  Public ReadOnly Property Key As System.Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  <DisplayName("Barcodename"),
  Description("Feld: BarcodeName. Nae of the Barcode <caption=Barcodename> <fielduse=edit> <prompt=Name des Barcodes> <sort=2>"),
  Display(Name:="Barcodename", Description:="Nae of the Barcode", ShortName:="Barcodename",
          Prompt:="Name des Barcodes", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True),
  Ixtelix.Data.EntityMemberMetadata(
      FieldName:="BarcodeName",
      Usage:=Ixtelix.Data.Usage.Edit,
      MaxLength:=50),
  Editable(True), Browsable(True)>
  Public Property BarcodeName As String
    Get
      ' Passes an empty string as the default value, whereas BarcodeDesc below passes none.
      Return GetRowValue(Of String)("BarcodeName", "")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("BarcodeName", value)
    End Set
  End Property

  <DisplayName("Beschreibung"),
   Description("Feld: BarcodeDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung des Barcode> <sort=3>"),
   Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung des Barcode",
           Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True),
    Ixtelix.Data.EntityMemberMetadata(
      FieldName:="BarcodeDesc",
      Usage:=Ixtelix.Data.Usage.Edit,
      MaxLength:=1000),
    Editable(True), Browsable(True)>
  Public Property BarcodeDesc As String
    Get
      ' No default is passed here, unlike the BarcodeName getter.
      Return GetRowValue(Of String)("BarcodeDesc")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("BarcodeDesc", value)
    End Set
  End Property

  <DisplayName("Activ"),
   Description("Feld: Activ. Tru if can be used in the system <caption=Activ> <fielduse=edit> <prompt=Active verwendbar> <sort=4>"),
   Display(Name:="Activ", Description:="Tru if can be used in the system", ShortName:="Activ",
           Prompt:="Active verwendbar", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True),
    Ixtelix.Data.EntityMemberMetadata(
      FieldName:="Activ",
      Usage:=Ixtelix.Data.Usage.Edit),
    Editable(True), Browsable(True)>
  Public Property Activ As Boolean
    Get
      ' Passes True as the default value for the Activ column.
      Return GetRowValue(Of Boolean)("Activ", True)
    End Get
    Set(ByVal value As Boolean)
      SetRowValue(Of Boolean)("Activ", value)
    End Set
  End Property

  <DisplayName("Barcodetyp"),
      Description("Feld: BType. Type of Barcode 1=1D; 2=2D (QR-Code) <caption=Barcodetyp> <fielduse=edit> <prompt=Typ des Barcode 1D oder 2D> <sort=5>"),
      Display(Name:="Barcodetyp", Description:="Type of Barcode 1=1D; 2=2D (QR-Code)", ShortName:="Barcodetyp",
              Prompt:="Typ des Barcode 1D oder 2D", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True),
      Ixtelix.Data.EntityMemberMetadata(FieldName:="BType", Usage:=Ixtelix.Data.Usage.Edit),
      Editable(True), Browsable(True)>
  Public Property BType As Integer?
    Get
      ' Nullable, so a row with no type can be held; the setter stores any Integer unchanged, not
      ' only 1 or 2.
      Return GetRowValue(Of Integer?)("BType")
    End Get
    Set(ByVal value As Integer?)
      SetRowValue(Of Integer?)("BType", value)
    End Set
  End Property

  <DisplayName("Aenderungsdatum"),
   Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=7>"),
   Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum",
           Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True),
    Ixtelix.Data.EntityMemberMetadata(
  FieldName:="DateEdited",
  Usage:=Ixtelix.Data.Usage.View),
    Editable(False), Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' Passes a fixed date literal as the default value; with no setter and Editable(False), this
      ' column is view only through this class.
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property

  <DisplayName("Erfasser"),
  Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=8>"),
  Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser",
          Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True),
   Ixtelix.Data.EntityMemberMetadata(
  FieldName:="UserEdited",
  Usage:=Ixtelix.Data.Usage.View,
  MaxLength:=25),
   Editable(False), Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Passes "sys" as the default value; read-only and marked View, like DateEdited.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#Region "Reference-Data"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
    Get
      ' Forwards to Manager; the False flag on Obsolete makes callers get a compiler warning, not
      ' an error.
      Return Me.Manager
    End Get
  End Property

  <Browsable(True), [ReadOnly](True)>
  Public ReadOnly Property Myself As BarcodeType
    Get
      ' Returns the row object itself as a browsable property, so a binding can reach the whole
      ' BarcodeType through a property path.
      Return Me
    End Get
  End Property

#End Region

#End Region

End Class
