' Exposes each column of a tblContToAdrTour row as a typed property that reads through GetRowValue
' and writes through SetRowValue. Non-nullable Boolean, Decimal, DateTime and String columns get a
' default value for the case where no value is held. Each foreign-key column is paired with a
' read-only lookup property. The key setter passes that lookup's name to SetRowValue. The lookup
' getter resolves the related row on a read while nothing is stored, takes it from a collection
' reached through Manager, and keeps it with SetRelObject. Two child collections, built from
' Manager and Me, hang off the row. The attributes supply captions, field usage and display order
' for generated grids and filters: raw key columns are not browsable, and most of their lookups
' are.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Api.Parts

Partial Public Class ContToAdrTour

#Region "Relations"

  ''' <summary>
  ''' Rows of this same type that belong to this row, built once from Manager and Me. HasItemMirror
  ''' counts this collection to decide whether the row has mirrors. UpdateItemsWithMirror walks it
  ''' to push values to those mirrors, and CreateMirror requeries it after adding one.
  ''' </summary>
  <DisplayName("Adresse/Tour/Conatiner")>
  <Browsable(False)>
  Public ReadOnly Property ContToAdrTours As ContToAdrTours
    Get
      ' The collection is constructed only while GetRelObject returns Nothing for this name. Once
      ' SetRelObject has stored one, later reads return the stored collection rather than building
      ' a new one.
      If [GetRelObject](Of ContToAdrTours)(NameOf(ContToAdrTours)) Is Nothing Then
        [SetRelObject](NameOf(ContToAdrTours), New ContToAdrTours(Manager, Me))
      End If
      ' The value is read back through GetRelObject, not taken from the New expression, so the
      ' first call and later calls go through the same path.
      Return [GetRelObject](Of ContToAdrTours)(NameOf(ContToAdrTours))
    End Get
  End Property

  ''' <summary>
  ''' Cleaning records for this row, created on first read in the same way as ContToAdrTours.
  ''' </summary>
  <DisplayName("Containerreinigungen")>
  <Browsable(False)>
  Public ReadOnly Property Cleaneds As Cleaneds
    Get
      If [GetRelObject](Of Cleaneds)(NameOf(Cleaneds)) Is Nothing Then
        [SetRelObject](NameOf(Cleaneds), New Cleaneds(Manager, Me))
      End If
      Return [GetRelObject](Of Cleaneds)(NameOf(Cleaneds))
    End Get
  End Property

#End Region

  ''' <summary  >
  ''' Feld: Key. 
  ''' </summary>
  ''' <value ></value>
  ''' <returns ></returns>
  ''' <remarks></remarks> 
  <Browsable(False)> _
  <DisplayName("Key")> _
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(True)> _
  Public ReadOnly Property Key() As Guid
    Get
      ' There is no setter here. Every CopyPropertyValues call in the class excludes Key, so each
      ' mirror keeps its own identity. UpdateItemsWithMirror does nothing while this is
      ' Guid.Empty, and CreateMirror writes this value into the new row's MirrorKey.
      Return [GetRowValue](Of Guid)(NameOf(Key))
    End Get
  End Property

  ''' <summary>
  ''' Feld: TourAdrKey. Key to table tblTourToAdr 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False)> _
  <DisplayName("Touradresse")> _
  <Description("Feld: TourAdrKey. Key to table tblTourToAdr <caption=Touradresse> <fielduse=dd> <prompt=Touradresse> <sort=2>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TourAdrKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key")> _
    <Display(Name:="Touradresse", Description:="Key to table tblTourToAdr", ShortName:="Touradresse", Prompt:="Touradresse", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(False)> _
          Public Property TourAdrKey() As Guid
    Get
      ' Never Nothing, because the type is a plain Guid. CreateMirror assigns it explicitly, and
      ' mirror syncing never copies it, so each mirror stays on its own tour address.
      Return [GetRowValue](Of Guid)(NameOf(TourAdrKey))
    End Get
    Set(value As Guid)
      ' Along with the value, SetRowValue receives the name TourAdr, which ties this column to the
      ' lookup property that resolves it from ToursAdrs.
      [SetRowValue](Of Guid)(NameOf(TourAdrKey), value, NameOf(TourAdr))
    End Set
  End Property

  ''' <summary>
  ''' Feld: TourAdrKey. Key to table tblTourToAdr 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Touradresse")> _
  <Description("Feld: TourAdrKey. Key to table tblTourToAdr <caption=Touradresse> <fielduse=dd> <prompt=Touradresse> <sort=2>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TourAdrKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTourToAdr", PkFieldName:="Key")> _
    <Display(Name:="Touradresse", Description:="Key to table tblTourToAdr", ShortName:="Touradresse", Prompt:="Touradresse", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public ReadOnly Property TourAdr() As ToursAdr
    Get
      ' The lookup runs only while nothing is stored and a Manager exists. Without a Manager, the
      ' getter returns whatever GetRelObject holds, which may be Nothing.
      If [GetRelObject](Of ToursAdr)(NameOf(TourAdr)) Is Nothing _
            AndAlso Manager IsNot Nothing Then
        ' Searches Manager.ToursAdrs on its Key column with the current TourAdrKey. ValidateScanId
        ' and MirrorInfo read TourInfo, Adr, AdrKey and CleaningOnly through the object found
        ' here.
        [SetRelObject](NameOf(TourAdr), Manager.ToursAdrs.FindItem("Key", TourAdrKey))
      End If
      Return [GetRelObject](Of ToursAdr)(NameOf(TourAdr))
    End Get
  End Property

  ''' <summary>
  ''' Feld: ContTypeKey. Key to ObjectItems 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False)> _
  <DisplayName("Behälter")> _
  <Description("Feld: ContTypeKey. Key to ObjectItems <caption=Behälter> <fielduse=dd> <prompt=Behälter> <sort=3>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ContTypeKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")> _
    <Display(Name:="Behälter", Description:="Key to ObjectItems", ShortName:="Behälter", Prompt:="Behälter", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(False)> _
          Public Property ContTypeKey() As Guid?
    Get
      ' A nullable key into the parts manager's object items. Validating reports
      ' ErrorMustSelectContainer when it equals Guid.Empty.
      Return [GetRowValue](Of Guid?)(NameOf(ContTypeKey))
    End Get
    Set(value As Guid?)
      ' Passes ContType as the related name. When a ContType change is reported, OnPropertyChanged
      ' clears the cached ObjectItem and may default Amount to 1.
      [SetRowValue](Of Guid?)(NameOf(ContTypeKey), value, NameOf(ContType))
    End Set
  End Property

  ''' <summary>
  ''' Feld: ContTypeKey. Key to ObjectItems 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Behälter")> _
  <Description("Feld: ContTypeKey. Key to ObjectItems <caption=Behälter> <fielduse=dd> <prompt=Behälter> <sort=3>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ContTypeKey", Usage:=Ixtelix.Data.Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")> _
    <Display(Name:="Behälter", Description:="Key to ObjectItems", ShortName:="Behälter", Prompt:="Behälter", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public ReadOnly Property ContType() As DataRowObject
    Get
      ' Each link from Manager through Application to PartsManager is checked before use. A row
      ' without that context therefore gets the stored value, possibly Nothing, instead of an
      ' exception.
      If [GetRelObject](Of DataRowObject)(NameOf(ContType)) Is Nothing _
            AndAlso Manager IsNot Nothing _
            AndAlso Manager.Application IsNot Nothing _
            AndAlso Manager.Application.PartsManager IsNot Nothing Then
        ' Returned as a plain DataRowObject. The ObjectItem property narrows it with TryCast and
        ' caches the result.
        [SetRelObject](NameOf(ContType), Manager.Application.PartsManager.ObjectItems.FindItem("Key", ContTypeKey))
      End If
      Return [GetRelObject](Of DataRowObject)(NameOf(ContType))
    End Get
  End Property

  ''' <summary>
  ''' Feld: Amount. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Anz")> _
  <Description("Feld: Amount. <caption=Anz> <fielduse=dd> <prompt=Anzahl Behälter> <sort=4>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Amount", Usage:=Ixtelix.Data.Usage.DropDown)> _
    <Display(Name:="Anz", ShortName:="Anz", Prompt:="Anzahl Behälter", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property Amount() As Int32?
    Get
      ' Container count, nullable and without a default. Validating allows a ScanId only when this
      ' is exactly 1. For example, Amount 2 with ScanId set puts an error on ScanId.
      Return [GetRowValue](Of Int32?)(NameOf(Amount))
    End Get
    Set(value As Int32?)
      [SetRowValue](Of Int32?)(NameOf(Amount), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ValidFrom. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Datum von")> _
  <Description("Feld: ValidFrom. <caption=Datum von> <fielduse=mand> <prompt=Datum von eingeben> <sort=5>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ValidFrom", Usage:=Ixtelix.Data.Usage.Mandatory)> _
    <Display(Name:="Datum von", ShortName:="Datum von", Prompt:="Datum von eingeben", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          <Required()> _
            Public Property ValidFrom() As DateTime?
    Get
      ' A mandatory start date typed DateTime?, so an unset column reads as Nothing rather than a
      ' default date.
      Return [GetRowValue](Of DateTime?)(NameOf(ValidFrom))
    End Get
    Set(value As DateTime?)
      [SetRowValue](Of DateTime?)(NameOf(ValidFrom), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ValidTo. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Datum bis")> _
  <Description("Feld: ValidTo. <caption=Datum bis> <fielduse=mand> <prompt=Datum bis eingeben> <sort=6>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ValidTo", Usage:=Ixtelix.Data.Usage.Mandatory)> _
    <Display(Name:="Datum bis", ShortName:="Datum bis", Prompt:="Datum bis eingeben", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          <Required()> _
            Public Property ValidTo() As DateTime?
    Get
      ' Mandatory end date, stored and read exactly like ValidFrom.
      Return [GetRowValue](Of DateTime?)(NameOf(ValidTo))
    End Get
    Set(value As DateTime?)
      [SetRowValue](Of DateTime?)(NameOf(ValidTo), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CleanOnDemand. true if container is only cleaned on demmand 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Reinigung bei Anruf")> _
  <Description("Feld: CleanOnDemand. true if container is only cleaned on demmand <caption=Reinigung bei Anruf> <fielduse=edit> <prompt=Aktiv nur auf Anruf zu reinigen> <sort=7>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CleanOnDemand", Usage:=Ixtelix.Data.Usage.Edit)> _
    <Display(Name:="Reinigung bei Anruf", Description:="true if container is only cleaned on demmand", ShortName:="Reinigung bei Anruf", Prompt:="Aktiv nur auf Anruf zu reinigen", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property CleanOnDemand() As Boolean
    Get
      ' Reads as False when the column has no value. Whenever this is False, OnPropertyChanged
      ' forces CleanNextTime back to False.
      Return [GetRowValue](Of Boolean)(NameOf(CleanOnDemand), False)
    End Get
    Set(value As Boolean)
      [SetRowValue](Of Boolean)(NameOf(CleanOnDemand), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: CleanNextTime. True if next toime to clean 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Reinigen")> _
  <Description("Feld: CleanNextTime. True if next toime to clean <caption=Reinigen> <fielduse=edit> <prompt=Nächstes mal Reinigen> <sort=8>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="CleanNextTime", Usage:=Ixtelix.Data.Usage.Edit)> _
    <Display(Name:="Reinigen", Description:="True if next toime to clean", ShortName:="Reinigen", Prompt:="Nächstes mal Reinigen", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property CleanNextTime() As Boolean
    Get
      ' Can stay True only while CleanOnDemand is True. After a change to either flag,
      ' OnPropertyChanged resets this to False if CleanOnDemand is False.
      Return [GetRowValue](Of Boolean)(NameOf(CleanNextTime), False)
    End Get
    Set(value As Boolean)
      [SetRowValue](Of Boolean)(NameOf(CleanNextTime), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: Price1. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Preis 1")> _
  <Description("Feld: Price1. <caption=Preis 1> <fielduse=edit> <prompt=Preis 1> <sort=9>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Price1", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=19)> _
    <Display(Name:="Preis 1", ShortName:="Preis 1", Prompt:="Preis 1", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property Price1() As Decimal
    Get
      ' Reads as 0D when no value is held, so callers never see Nothing for a price.
      Return [GetRowValue](Of Decimal)(NameOf(Price1), 0D)
    End Get
    Set(value As Decimal)
      [SetRowValue](Of Decimal)(NameOf(Price1), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False)> _
  <DisplayName("Textcode 1")> _
  <Description("Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 1> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=10>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TextCode1Key", Usage:=Ixtelix.Data.Usage.DropDownText, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Display(Name:="Textcode 1", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 1", Prompt:="Texcode für alternativen Text", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(False)> _
          Public Property TextCode1Key() As Guid?
    Get
      Return [GetRowValue](Of Guid?)(NameOf(TextCode1Key))
    End Get
    Set(value As Guid?)
      ' Names TextCode1 as the related lookup. The key itself is not browsable, and the caption
      ' appears on TextCode1.
      [SetRowValue](Of Guid?)(NameOf(TextCode1Key), value, NameOf(TextCode1))
    End Set
  End Property

  ''' <summary>
  ''' Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Textcode 1")> _
  <Description("Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 1> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=10>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TextCode1Key", Usage:=Ixtelix.Data.Usage.DropDownText, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Display(Name:="Textcode 1", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 1", Prompt:="Texcode für alternativen Text", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public ReadOnly Property TextCode1() As DataRowObject
    Get
      ' Guards each step down to BaseDataManager before searching TextBlocks, so a row with no
      ' application context returns the stored value.
      If [GetRelObject](Of DataRowObject)(NameOf(TextCode1)) Is Nothing _
            AndAlso Manager IsNot Nothing _
            AndAlso Manager.Application IsNot Nothing _
            AndAlso Manager.Application.BaseDataManager IsNot Nothing Then
        ' Searches the TextBlocks collection on its Key column with the current TextCode1Key.
        [SetRelObject](NameOf(TextCode1), Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", TextCode1Key))
      End If
      Return [GetRelObject](Of DataRowObject)(NameOf(TextCode1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: Price2. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Preis 2")> _
  <Description("Feld: Price2. <caption=Preis 2> <fielduse=edit> <prompt=Preis 2> <sort=11>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="Price2", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=19)> _
    <Display(Name:="Preis 2", ShortName:="Preis 2", Prompt:="Preis 2", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property Price2() As Decimal
    Get
      ' Same default handling as Price1: a missing value reads as 0D.
      Return [GetRowValue](Of Decimal)(NameOf(Price2), 0D)
    End Get
    Set(value As Decimal)
      [SetRowValue](Of Decimal)(NameOf(Price2), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False)> _
  <DisplayName("Textcode 2")> _
  <Description("Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 2> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=12>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TextCode2Key", Usage:=Ixtelix.Data.Usage.DropDownText, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Display(Name:="Textcode 2", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 2", Prompt:="Texcode für alternativen Text", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(False)> _
          Public Property TextCode2Key() As Guid?
    Get
      Return [GetRowValue](Of Guid?)(NameOf(TextCode2Key))
    End Get
    Set(value As Guid?)
      ' Same pairing as TextCode1Key and TextCode1, with a separate key column.
      [SetRowValue](Of Guid?)(NameOf(TextCode2Key), value, NameOf(TextCode2))
    End Set
  End Property

  ''' <summary>
  ''' Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Textcode 2")> _
  <Description("Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 2> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=12>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TextCode2Key", Usage:=Ixtelix.Data.Usage.DropDownText, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Display(Name:="Textcode 2", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 2", Prompt:="Texcode für alternativen Text", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public ReadOnly Property TextCode2() As DataRowObject
    Get
      ' Resolved from BaseDataManager.TextBlocks exactly like TextCode1, but using TextCode2Key.
      If [GetRelObject](Of DataRowObject)(NameOf(TextCode2)) Is Nothing _
            AndAlso Manager IsNot Nothing _
            AndAlso Manager.Application IsNot Nothing _
            AndAlso Manager.Application.BaseDataManager IsNot Nothing Then
        [SetRelObject](NameOf(TextCode2), Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", TextCode2Key))
      End If
      Return [GetRelObject](Of DataRowObject)(NameOf(TextCode2))
    End Get
  End Property

  ''' <summary>
  ''' Feld: DeputyDate. Letztes Stelldatum 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Stelldatum")> _
  <Description("Feld: DeputyDate. Letztes Stelldatum <caption=Stelldatum> <fielduse=view> <prompt=Letztes Stellungsdatum> <sort=13>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeputyDate", Usage:=Ixtelix.Data.Usage.View)> _
    <Display(Name:="Stelldatum", Description:="Letztes Stelldatum", ShortName:="Stelldatum", Prompt:="Letztes Stellungsdatum", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(False)> _
          Public Property DeputyDate() As DateTime?
    Get
      ' Marked Editable(False) with View usage, yet it has a public setter, so code can still
      ' assign it. ValidateScanId prints this date for conflicting rows, and a Nothing value
      ' prints as DateTime.MinValue in short-date form.
      Return [GetRowValue](Of DateTime?)(NameOf(DeputyDate))
    End Get
    Set(value As DateTime?)
      [SetRowValue](Of DateTime?)(NameOf(DeputyDate), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: LastEmptying. Letztes Leerungsdatum 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Leerungsdatum")> _
  <Description("Feld: LastEmptying. Letztes Leerungsdatum <caption=Leerungsdatum> <fielduse=edit> <prompt=Letztes Leerungsdatum> <sort=14>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="LastEmptying", Usage:=Ixtelix.Data.Usage.Edit)> _
    <Display(Name:="Leerungsdatum", Description:="Letztes Leerungsdatum", ShortName:="Leerungsdatum", Prompt:="Letztes Leerungsdatum", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property LastEmptying() As DateTime?
    Get
      ' Nullable, so an unknown emptying date reads as Nothing. Unlike DeputyDate, it is marked
      ' editable.
      Return [GetRowValue](Of DateTime?)(NameOf(LastEmptying))
    End Get
    Set(value As DateTime?)
      [SetRowValue](Of DateTime?)(NameOf(LastEmptying), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: ScanId. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Scan-ID")> _
  <Description("Feld: ScanId. <caption=Scan-ID> <fielduse=edit> <prompt=Behälter Scan-ID> <sort=15>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="ScanId", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)> _
    <Display(Name:="Scan-ID", ShortName:="Scan-ID", Prompt:="Behälter Scan-ID", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(True)> _
          Public Property ScanId() As String
    Get
      ' Metadata limits the length to 25. Validating, ToString and both ScanId validators all test
      ' it with IsNullOrWhiteSpace, so blank or whitespace-only text counts as no ScanId.
      Return [GetRowValue](Of String)(NameOf(ScanId))
    End Get
    Set(value As String)
      [SetRowValue](Of String)(NameOf(ScanId), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: MirrorKey. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(False)> _
  <DisplayName("Spiegelbehälter")> _
  <Description("Feld: MirrorKey. <caption=Spiegelbehälter> <fielduse=hidden> <prompt=Behälter von anderer Tour> <sort=16>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="MirrorKey", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key")> _
    <Display(Name:="Spiegelbehälter", ShortName:="Spiegelbehälter", Prompt:="Behälter von anderer Tour", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(False)> _
          Public Property MirrorKey() As Guid?
    Get
      ' Refers to another row of this same table. A non-empty value makes this row a mirror of
      ' that row, as long as IsDeleted is False.
      Return [GetRowValue](Of Guid?)(NameOf(MirrorKey))
    End Get
    Set(value As Guid?)
      ' Names Mirror as the related lookup. A MirrorKey change makes OnPropertyChanged raise
      ' notifications for IsMirror and IsMirrorOrHasMirrors.
      [SetRowValue](Of Guid?)(NameOf(MirrorKey), value, NameOf(Mirror))
    End Set
  End Property

  ''' <summary>
  ''' Feld: MirrorKey. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Spiegelbehälter")> _
  <Description("Feld: MirrorKey. <caption=Spiegelbehälter> <fielduse=hidden> <prompt=Behälter von anderer Tour> <sort=16>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="MirrorKey", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key")> _
    <Display(Name:="Spiegelbehälter", ShortName:="Spiegelbehälter", Prompt:="Behälter von anderer Tour", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(True)> _
          Public ReadOnly Property Mirror() As ContToAdrTour
    Get
      ' Resolved only when nothing is stored and a Manager exists.
      If [GetRelObject](Of ContToAdrTour)(NameOf(Mirror)) Is Nothing _
            AndAlso Manager IsNot Nothing Then
        ' Searches Manager.ContToAdrTours by Key. UpdateItemsWithMirror copies a mirror's values
        ' into this row and then walks this row's ContToAdrTours to reach the other mirrors.
        [SetRelObject](NameOf(Mirror), Manager.ContToAdrTours.FindItem("Key", MirrorKey))
      End If
      Return [GetRelObject](Of ContToAdrTour)(NameOf(Mirror))
    End Get
  End Property

  ''' <summary>
  ''' Feld: TempLocated. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Temporärbehälter")> _
  <Description("Feld: TempLocated. <caption=Temporärbehälter> <fielduse=hidden> <prompt=Behälter temporär zugeordnet> <sort=17>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="TempLocated", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
    <Display(Name:="Temporärbehälter", ShortName:="Temporärbehälter", Prompt:="Behälter temporär zugeordnet", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(True)> _
          Public Property TempLocated() As Boolean
    Get
      ' Excluded from every CopyPropertyValues call in the class, so each mirror and its source
      ' keep separate values.
      Return [GetRowValue](Of Boolean)(NameOf(TempLocated), False)
    End Get
    Set(value As Boolean)
      [SetRowValue](Of Boolean)(NameOf(TempLocated), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: IsDeleted. Flag if record is no more used instead of deleted 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Gelöscht")> _
  <Description("Feld: IsDeleted. Flag if record is no more used instead of deleted <caption=Gelöscht> <fielduse=hidden> <prompt=Flag if record is deleted e.g. nor more in use> <sort=18>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="IsDeleted", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
    <Display(Name:="Gelöscht", Description:="Flag if record is no more used instead of deleted", ShortName:="Gelöscht", Prompt:="Flag if record is deleted e.g. nor more in use", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
        <Editable(True)> _
          Public Property IsDeleted() As Boolean
    Get
      ' Also excluded from mirror copying. While it is True, IsMirror returns False, so HasMirrors
      ' falls through to counting this row's collection.
      Return [GetRowValue](Of Boolean)(NameOf(IsDeleted), False)
    End Get
    Set(value As Boolean)
      [SetRowValue](Of Boolean)(NameOf(IsDeleted), value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Aenderungsdatum")> _
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=20>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)> _
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(False)> _
          Public ReadOnly Property DateEdited() As DateTime
    Get
      ' No setter. When the column has no value, this reads as the fixed DateTime built here
      ' rather than Nothing.
      Return [GetRowValue](Of DateTime)(NameOf(DateEdited), New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. 
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <DisplayName("Erfasser")> _
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=21>")> _
  <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)> _
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
        <Editable(False)> _
          Public ReadOnly Property UserEdited() As String
    Get
      ' No setter. A missing value reads as the literal "sys".
      Return [GetRowValue](Of String)(NameOf(UserEdited), "sys")
    End Get
  End Property

  ''' <summary>
  ''' Returns MyBase.Manager, the same object the Manager property exposes. The Obsolete attribute
  ''' turns each use into a compiler warning that points to Manager.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!")>
  <Browsable(False)> <[ReadOnly](True)>
  Public ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
    Get
      Return MyBase.Manager
    End Get
  End Property

  ''' <exclude />
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As ContToAdrTour
    Get
      ' Returns the instance itself, so a binding or member path ending in Myself yields the whole
      ' row.
      Return Me
    End Get
  End Property

End Class
