' Wraps one row of the tblDispoDoc table as a data-bound object, exposing each column through
' typed getters and setters and turning foreign-key columns into related rows that are looked up
' lazily. It serves as a schedulable event by joining separate date and time columns into FromDate
' and ToDate. When the start date or start time is edited, OnPropertyChanged moves the matching
' end column so the event keeps its length. It finds that length from the old start value, which
' the PropertyChanging handler stores just before the change. Validating then rejects any row
' whose end falls before its start.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Windows.Controls.Dashboard

''' <summary>
''' Class metadata binds the type to the tblDispoDoc table and the DispoDoc data table, asks for
''' filtering on the server, and marks the type as not editable in grids.
''' </summary>
<DisplayName("")>
<Description("Tabelle: tblDispoDoc. Table for Disporders")>
<EntityClassMetadata(TableName:="tblDispoDoc", DataTableName:="DispoDoc", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditable(False)>
Public Class DispoDoc
  Inherits DataRowObject(Of DispositionManager)
  Implements ISchedulableEvent


  ''' <summary>
  ''' Start time of day as it was just before the last WhichTimeFrom change, written by the
  ''' PropertyChanging handler; until the first change it holds the default DateTime.
  ''' </summary>
  Private _previousWhichTimeFrom As DateTime
  ''' <summary>
  ''' Start date as it was just before the last WhichDateFrom change; a null column is stored as the
  ''' default DateTime.
  ''' </summary>
  Private _previousWhichDateFrom As DateTime
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Takes only the date part of WhichDateFrom and only the time of day of WhichTimeFrom, so
  ''' whatever date the time column carries is ignored; for example, day D plus a time value of
  ''' 14:30 on any day gives D at 14:30, and null columns count as midnight of the default DateTime.
  ''' </summary>
  Public Property FromDate As Date Implements ISchedulableEvent.FromDate
    Get
      Return WhichDateFrom.GetValueOrDefault.Date.Add(WhichTimeFrom.GetValueOrDefault.TimeOfDay)
    End Get
    Set(value As Date)
      ' The time column is written first, so its change handler shifts the end time before the
      ' date column changes and shifts the end date; setting FromDate on a changed row therefore
      ' moves the whole event and keeps its length.
      WhichTimeFrom = value
      WhichDateFrom = value.Date
    End Set
  End Property

  ''' <summary>
  ''' Built like FromDate, from the date part of WhichDateTo and the time of day of WhichTimeTo.
  ''' </summary>
  Public Property ToDate As Date Implements ISchedulableEvent.ToDate
    Get
      Return WhichDateTo.GetValueOrDefault.Date.Add(WhichTimeTo.GetValueOrDefault.TimeOfDay)
    End Get
    Set(value As Date)
      ' Setting ToDate changes only the end columns; the end-side branches in OnPropertyChanged
      ' shift nothing.
      WhichTimeTo = value
      WhichDateTo = value.Date
    End Set
  End Property

  ''' <summary>
  ''' Uses ToString, which returns the dispo number, so a change to DispoNbr also raises a
  ''' DisplayText notification in OnPropertyChanged.
  ''' </summary>
  Public ReadOnly Property DisplayText As String Implements ISchedulableEvent.DisplayText
    Get
      Return ToString()
    End Get
  End Property

  ''' <summary>
  ''' Raises notifications for derived properties and keeps the end aligned with the start. The
  ''' derived names go out before the changed column's own name, which is raised last, after the
  ''' Select.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(propertyName As String)
    Select Case propertyName
      ' Any of the four date or time columns can change FromDate or ToDate, so both computed
      ' properties are raised and bound schedule views read them again.
      Case "WhichDateFrom", "WhichDateTo", "WhichTimeFrom", "WhichTimeTo"
        MyBase.OnPropertyChanged("FromDate")
        MyBase.OnPropertyChanged("ToDate")
        ' Moving the start time keeps the time span: new end = new start + (old end time of day −
        ' old start time of day). Example: start 08:00, end 10:00, start moved to 09:00 gives a
        ' span of 2 h and an end of 11:00. This runs only while the row has pending changes.
        If propertyName = "WhichTimeFrom" AndAlso HasChanges Then
          Dim tsd = WhichTimeTo.GetValueOrDefault.TimeOfDay - _previousWhichTimeFrom.TimeOfDay
          ' An end time at exactly midnight counts as unset, so the span defaults to one hour; for
          ' example, a start set to 09:00 then gives an end of 10:00.
          If WhichTimeTo.GetValueOrDefault.TimeOfDay = TimeSpan.Zero Then
            tsd = TimeSpan.FromHours(1.0)
          End If
          ' Writing WhichTimeTo calls this method again with "WhichTimeTo", which only raises
          ' FromDate and ToDate, so the calls stop there. The sum is lifted over the nullable, so
          ' a null WhichTimeFrom makes the end time null.
          WhichTimeTo = WhichTimeFrom + tsd
        End If
        ' Moving the start date keeps the gap in whole days between start and end. Example: start
        ' on day 10, end on day 12, start moved to day 15 gives a gap of 2 and an end on day 17. A
        ' null end date makes the difference null, the gap 0, and the end equal to the new start
        ' date.
        If propertyName = "WhichDateFrom" AndAlso HasChanges Then
          Dim dd = (WhichDateTo - _previousWhichDateFrom).GetValueOrDefault.Days
          WhichDateTo = WhichDateFrom.GetValueOrDefault.AddDays(dd)
        End If
      ' DisplayText depends on DispoNbr alone, so only this column triggers its notification.
      Case "DispoNbr"
        MyBase.OnPropertyChanged("DisplayText")
    End Select
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' Stores the old start time or start date while its change is announced. The span and day-gap
  ''' calculations in OnPropertyChanged depend on this handler running before the new value is
  ''' written.
  ''' </summary>
  Private Sub DispoDoc_PropertyChanging(sender As Object, e As System.ComponentModel.PropertyChangingEventArgs) Handles Me.PropertyChanging
    If e.PropertyName = "WhichTimeFrom" Then
      _previousWhichTimeFrom = WhichTimeFrom.GetValueOrDefault
    End If
    If e.PropertyName = "WhichDateFrom" Then
      _previousWhichDateFrom = WhichDateFrom.GetValueOrDefault
    End If
  End Sub


  ''' <summary>
  ''' Used as the display text; it gives the dispo number and no other field.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return DispoNbr.ToString()
  End Function

  ''' <summary>
  ''' Checks the order of start and end; every failing check sets a column error and makes the
  ''' result False. Null columns count as the default DateTime, so a row with no dates at all
  ''' passes.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Dim result As Boolean = True
    ' Compares calendar dates only and puts the error on WhichDateTo; times are left to the next
    ' check.
    If WhichDateFrom.GetValueOrDefault.Date > WhichDateTo.GetValueOrDefault.Date Then
      result = False
      SetColumnError(DispositionStrings.MsgDateToMustBeGreaterOrEqualDateFrom, "WhichDateTo")
    End If
    ' Times are compared only when start and end fall on the same date. On different dates the
    ' time order does not matter, and an end date before the start date has already been reported
    ' above.
    If WhichDateFrom.GetValueOrDefault.Date = WhichDateTo.GetValueOrDefault.Date Then
      ' Equal start and end pass; for example, from 10:00 to 09:00 on the same date fails and
      ' marks WhichTimeTo.
      If WhichDateFrom.GetValueOrDefault.Date + WhichTimeFrom.GetValueOrDefault.TimeOfDay > WhichDateTo.GetValueOrDefault.Date + WhichTimeTo.GetValueOrDefault.TimeOfDay Then
        result = False
        SetColumnError(DispositionStrings.MsgTimeToMustBeGreaterOrEqualTimeFrom, "WhichTimeTo")
      End If
    End If
    Return result
  End Function
  ''' <summary>
  ''' Handles no related data on delete and always reports success.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Saves no related data and always reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function


#Region "Child-Tables"


#Region "DispoDocDetails"
  ''' <summary>
  ''' The child list is created on first access with the manager and this row as arguments and then
  ''' kept as a relation object, so later reads return the same instance.
  ''' </summary>
  <DisplayName(""), Browsable(False)> Public ReadOnly Property DispoDocDetails() As DispoDocDetails
    Get
      If GetRelObject(Of DispoDocDetails)("DispoDocDetails") Is Nothing Then
        SetRelObject("DispoDocDetails", New DispoDocDetails(Manager, Me))
      End If
      Return GetRelObject(Of DispoDocDetails)("DispoDocDetails")
    End Get
  End Property
#End Region

#End Region

  ''' <summary>
  ''' Primary key of the row; it is read-only here, so code can only read the value stored in the
  ''' row.
  ''' </summary>
  <DisplayName("Key"), DataAnnotations.Editable(True), Browsable(False), Description("Feld: Key. <sort=1>")> <EntityMemberMetadata(FieldName:="Key", IsPrimaryKey:=True), Display(Order:=1, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property Key() As System.Guid
    Get
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Raw foreign key into tblDocParams. The setter passes the name "DocParam", the same relation
  ''' name the DocParam property caches its lookup under.
  ''' </summary>
  <DisplayName("DocParamKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: DocParamKey. <sort=2>")> <EntityMemberMetadata(FieldName:="DocParamKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DocParamKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("DocParamKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("DocParamKey", value, "DocParam")
    End Set
  End Property

    ''' <summary>
    ''' Resolves DocParamKey through the invoice manager's DocParams. If the manager, the
    ''' application or the invoice manager is missing, it returns Nothing without caching, so a
    ''' later read tries again. A successful FindItem result is cached as the "DocParam" relation;
    ''' when FindItem finds nothing, the cache stays empty and the search runs again on the next
    ''' read.
    ''' </summary>
    <DisplayName("DocParamKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DocParamKey. <sort=2>")> <EntityMemberMetadata(FieldName:="DocParamKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key"), Display(Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property DocParam() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("DocParam") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.InvoiceManager Is Nothing Then Return Nothing
        SetRelObject("DocParam", Manager.Application.InvoiceManager.DocParams.FindItem("Key", DocParamKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("DocParam")
    End Get
  End Property

  ''' <summary>
  ''' The number shown by ToString and DisplayText; a change to it raises DisplayText as well.
  ''' </summary>
  <DisplayName("DispoNbr"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DispoNbr. <sort=3>")> <EntityMemberMetadata(FieldName:="DispoNbr"), Display(Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DispoNbr() As System.Nullable(Of Integer)
    Get
      Return GetRowValue(Of System.Nullable(Of Integer))("DispoNbr")
    End Get
    Set(ByVal value As System.Nullable(Of Integer))
      SetRowValue(Of System.Nullable(Of Integer))("DispoNbr", value)
    End Set
  End Property

  <DisplayName("DispoCreationDate"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DispoCreationDate. <sort=4>")> <EntityMemberMetadata(FieldName:="DispoCreationDate"), Display(Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DispoCreationDate() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("DispoCreationDate")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("DispoCreationDate", value)
    End Set
  End Property

  <DisplayName("RealizationDate"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: RealizationDate. <sort=5>")> <EntityMemberMetadata(FieldName:="RealizationDate"), Display(Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property RealizationDate() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("RealizationDate")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("RealizationDate", value)
    End Set
  End Property

  ''' <summary>
  ''' Only the date part of this value is used by FromDate, the day-shift logic and Validating.
  ''' </summary>
  <DisplayName("WhichDateFrom"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: WhichDateFrom. <sort=6>")> <EntityMemberMetadata(FieldName:="WhichDateFrom"), Display(Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property WhichDateFrom() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("WhichDateFrom")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("WhichDateFrom", value)
    End Set
  End Property

  ''' <summary>
  ''' Moved automatically by the same number of days whenever WhichDateFrom changes on a row with
  ''' pending changes.
  ''' </summary>
  <DisplayName("WhichDateTo"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: WhichDateTo. <sort=7>")> <EntityMemberMetadata(FieldName:="WhichDateTo"), Display(Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property WhichDateTo() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("WhichDateTo")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("WhichDateTo", value)
    End Set
  End Property

  ''' <summary>
  ''' Only the time of day of this value is read; changing it drives the end-time shift in
  ''' OnPropertyChanged.
  ''' </summary>
  <DisplayName("WhichTimeFrom"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: WhichTimeFrom. <sort=8>")> <EntityMemberMetadata(FieldName:="WhichTimeFrom"), Display(Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property WhichTimeFrom() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("WhichTimeFrom")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("WhichTimeFrom", value)
    End Set
  End Property

  ''' <summary>
  ''' Only its time of day is read; a stored midnight is taken as unset when the start time moves,
  ''' and the span then defaults to one hour.
  ''' </summary>
  <DisplayName("WhichTimeTo"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: WhichTimeTo. <sort=9>")> <EntityMemberMetadata(FieldName:="WhichTimeTo"), Display(Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property WhichTimeTo() As System.Nullable(Of DateTime)
    Get
      Return GetRowValue(Of System.Nullable(Of DateTime))("WhichTimeTo")
    End Get
    Set(ByVal value As System.Nullable(Of DateTime))
      SetRowValue(Of System.Nullable(Of DateTime))("WhichTimeTo", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw key into tblAddresses for the invoice address; its setter is tied to the "InvoiceAdress"
  ''' relation.
  ''' </summary>
  <DisplayName("InvoiceAdressKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: InvoiceAdressKey. <sort=10>")> <EntityMemberMetadata(FieldName:="InvoiceAdressKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property InvoiceAdressKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("InvoiceAdressKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("InvoiceAdressKey", value, "InvoiceAdress")
    End Set
  End Property

    ''' <summary>
    ''' Same lazy, cached lookup as DocParam, but searches the address manager's Addresses by
    ''' InvoiceAdressKey.
    ''' </summary>
    <DisplayName("InvoiceAdressKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: InvoiceAdressKey. <sort=10>")> <EntityMemberMetadata(FieldName:="InvoiceAdressKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"), Display(Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property InvoiceAdress() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("InvoiceAdress") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        SetRelObject("InvoiceAdress", Manager.Application.AddressManager.Addresses.FindItem("Key", InvoiceAdressKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("InvoiceAdress")
    End Get
  End Property

  ''' <summary>
  ''' Second key into tblAddresses, tied to the "DeliverAdrPlace" relation.
  ''' </summary>
  <DisplayName("DeliverAdrPlaceKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: DeliverAdrPlaceKey. <sort=11>")> <EntityMemberMetadata(FieldName:="DeliverAdrPlaceKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DeliverAdrPlaceKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("DeliverAdrPlaceKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("DeliverAdrPlaceKey", value, "DeliverAdrPlace")
    End Set
  End Property

    ''' <summary>
    ''' Looks up DeliverAdrPlaceKey in the same Addresses collection as InvoiceAdress and caches the
    ''' result as a separate relation, so the two addresses never share a cache entry.
    ''' </summary>
    <DisplayName("DeliverAdrPlaceKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverAdrPlaceKey. <sort=11>")> <EntityMemberMetadata(FieldName:="DeliverAdrPlaceKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key"), Display(Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property DeliverAdrPlace() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliverAdrPlace") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        SetRelObject("DeliverAdrPlace", Manager.Application.AddressManager.Addresses.FindItem("Key", DeliverAdrPlaceKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliverAdrPlace")
    End Get
  End Property

  ''' <summary>
  ''' Free-text delivery name lines, the street and the other text columns below carry the MaxLength
  ''' values given in their metadata.
  ''' </summary>
  <DisplayName("DeliverAdrName1"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverAdrName1. <sort=12>")> <EntityMemberMetadata(FieldName:="DeliverAdrName1", MaxLength:=50), Display(Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeliverAdrName1() As String
    Get
      Return GetRowValue(Of String)("DeliverAdrName1")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliverAdrName1", value)
    End Set
  End Property

  <DisplayName("DeliverAdrName2"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverAdrName2. <sort=13>")> <EntityMemberMetadata(FieldName:="DeliverAdrName2", MaxLength:=50), Display(Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeliverAdrName2() As String
    Get
      Return GetRowValue(Of String)("DeliverAdrName2")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliverAdrName2", value)
    End Set
  End Property

  <DisplayName("DeliverAdrName3"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverAdrName3. <sort=14>")> <EntityMemberMetadata(FieldName:="DeliverAdrName3", MaxLength:=50), Display(Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeliverAdrName3() As String
    Get
      Return GetRowValue(Of String)("DeliverAdrName3")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliverAdrName3", value)
    End Set
  End Property

  <DisplayName("DeliverAdrStreet"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverAdrStreet. <sort=15>")> <EntityMemberMetadata(FieldName:="DeliverAdrStreet", MaxLength:=50), Display(Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DeliverAdrStreet() As String
    Get
      Return GetRowValue(Of String)("DeliverAdrStreet")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DeliverAdrStreet", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw key into tblZips for the delivery postal code.
  ''' </summary>
  <DisplayName("DeliverZipKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: DeliverZipKey. <sort=16>")> <EntityMemberMetadata(FieldName:="DeliverZipKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblZips", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DeliverZipKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("DeliverZipKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("DeliverZipKey", value, "DeliverZip")
    End Set
  End Property

    ''' <summary>
    ''' Searches the address manager's Zips collection, not Addresses, and uses the same null guards
    ''' and caching as the other lookups.
    ''' </summary>
    <DisplayName("DeliverZipKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DeliverZipKey. <sort=16>")> <EntityMemberMetadata(FieldName:="DeliverZipKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblZips", PkFieldName:="Key"), Display(Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property DeliverZip() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliverZip") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        SetRelObject("DeliverZip", Manager.Application.AddressManager.Zips.FindItem("Key", DeliverZipKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("DeliverZip")
    End Get
  End Property

  ''' <summary>
  ''' Raw key into tblCarTypes, tied to the "CarType" relation.
  ''' </summary>
  <DisplayName("CarTypeKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: CarTypeKey. <sort=17>")> <EntityMemberMetadata(FieldName:="CarTypeKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCarTypes", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property CarTypeKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("CarTypeKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("CarTypeKey", value, "CarType")
    End Set
  End Property

    ''' <summary>
    ''' Resolved through the cars-pool manager's CarTypes. A missing cars-pool manager returns
    ''' Nothing without caching.
    ''' </summary>
    <DisplayName("CarTypeKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: CarTypeKey. <sort=17>")> <EntityMemberMetadata(FieldName:="CarTypeKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCarTypes", PkFieldName:="Key"), Display(Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property CarType() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("CarType") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.CarsPoolManager Is Nothing Then Return Nothing
        SetRelObject("CarType", Manager.Application.CarsPoolManager.CarTypes.FindItem("Key", CarTypeKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("CarType")
    End Get
  End Property

  ''' <summary>
  ''' Raw key into tblVehicles, tied to the "Vehicles" relation.
  ''' </summary>
  <DisplayName("VehiclesKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: VehiclesKey. <sort=18>")> <EntityMemberMetadata(FieldName:="VehiclesKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblVehicles", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property VehiclesKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("VehiclesKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("VehiclesKey", value, "Vehicles")
    End Set
  End Property

    ''' <summary>
    ''' Resolved through the cars-pool manager's Vehicles and cached on success.
    ''' </summary>
    <DisplayName("VehiclesKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: VehiclesKey. <sort=18>")> <EntityMemberMetadata(FieldName:="VehiclesKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblVehicles", PkFieldName:="Key"), Display(Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property Vehicles() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("Vehicles") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.CarsPoolManager Is Nothing Then Return Nothing
        SetRelObject("Vehicles", Manager.Application.CarsPoolManager.Vehicles.FindItem("Key", VehiclesKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("Vehicles")
    End Get
  End Property

  ''' <summary>
  ''' Raw key into tblDrivers, tied to the "Drivers" relation.
  ''' </summary>
  <DisplayName("DriversKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: DriversKey. <sort=19>")> <EntityMemberMetadata(FieldName:="DriversKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DriversKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("DriversKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("DriversKey", value, "Drivers")
    End Set
  End Property

    ''' <summary>
    ''' Resolved through the cars-pool manager's Drivers and cached on success.
    ''' </summary>
    <DisplayName("DriversKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DriversKey. <sort=19>")> <EntityMemberMetadata(FieldName:="DriversKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDrivers", PkFieldName:="Key"), Display(Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property Drivers() As Ixtelix.Data.DataRowObject
    Get
      If GetRelObject(Of Ixtelix.Data.DataRowObject)("Drivers") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.CarsPoolManager Is Nothing Then Return Nothing
        SetRelObject("Drivers", Manager.Application.CarsPoolManager.Drivers.FindItem("Key", DriversKey))
      End If
      Return GetRelObject(Of Ixtelix.Data.DataRowObject)("Drivers")
    End Get
  End Property

  <DisplayName("Comission"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: Comission. <sort=20>")> <EntityMemberMetadata(FieldName:="Comission", MaxLength:=200), Display(Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property Comission() As String
    Get
      Return GetRowValue(Of String)("Comission")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("Comission", value)
    End Set
  End Property

  <DisplayName("ProjectNbr"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: ProjectNbr. <sort=21>")> <EntityMemberMetadata(FieldName:="ProjectNbr", MaxLength:=25), Display(Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property ProjectNbr() As String
    Get
      Return GetRowValue(Of String)("ProjectNbr")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("ProjectNbr", value)
    End Set
  End Property

  <DisplayName("PlaceFrom"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: PlaceFrom. <sort=22>")> <EntityMemberMetadata(FieldName:="PlaceFrom", MaxLength:=200), Display(Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property PlaceFrom() As String
    Get
      Return GetRowValue(Of String)("PlaceFrom")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("PlaceFrom", value)
    End Set
  End Property

  <DisplayName("PlaceTo"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: PlaceTo. <sort=23>")> <EntityMemberMetadata(FieldName:="PlaceTo", MaxLength:=200), Display(Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property PlaceTo() As String
    Get
      Return GetRowValue(Of String)("PlaceTo")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("PlaceTo", value)
    End Set
  End Property

  <DisplayName("DispoNote"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DispoNote. <sort=24>")> <EntityMemberMetadata(FieldName:="DispoNote", MaxLength:=-1), Display(Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public Property DispoNote() As String
    Get
      Return GetRowValue(Of String)("DispoNote")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DispoNote", value)
    End Set
  End Property

  ''' <summary>
  ''' Raw key into tblDispoOrderTypes, tied to the "DispoOrderType" relation.
  ''' </summary>
  <DisplayName("DispoOrderTypeKey"), DataAnnotations.Editable(False), Browsable(False), Description("Feld: DispoOrderTypeKey. <sort=25>")> <EntityMemberMetadata(FieldName:="DispoOrderTypeKey", NoFilter:=True, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key"), Display(AutoGenerateField:=False, AutoGenerateFilter:=False)>
  Public Property DispoOrderTypeKey() As System.Nullable(Of System.Guid)
    Get
      Return GetRowValue(Of System.Nullable(Of System.Guid))("DispoOrderTypeKey")
    End Get
    Set(ByVal value As System.Nullable(Of System.Guid))
      SetRowValue(Of System.Nullable(Of System.Guid))("DispoOrderTypeKey", value, "DispoOrderType")
    End Set
  End Property

    ''' <summary>
    ''' Unlike the other lookups, this one returns a typed DispoOrderType and reads DispoOrderTypes
    ''' from this row's own manager, so Manager is the only check.
    ''' </summary>
    <DisplayName("DispoOrderTypeKey"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DispoOrderTypeKey. <sort=25>")> <EntityMemberMetadata(FieldName:="DispoOrderTypeKey", NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key"), Display(Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property DispoOrderType() As DispoOrderType
    Get
      If GetRelObject(Of DispoOrderType)("DispoOrderType") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        ' When the type is not found, nothing is cached, so the search runs again on the next
        ' read.
        SetRelObject("DispoOrderType", Manager.DispoOrderTypes.FindItem("Key", DispoOrderTypeKey))
      End If
      Return GetRelObject(Of DispoOrderType)("DispoOrderType")
    End Get
  End Property


  ''' <summary>
  ''' Read-only audit column; when the row has no value, the fixed default passed to GetRowValue is
  ''' returned.
  ''' </summary>
  <DisplayName("DateEdited"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: DateEdited. <sort=27>")> <EntityMemberMetadata(FieldName:="DateEdited"), Display(Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property DateEdited() As Date
    Get
      Return GetRowValue("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Read-only audit column that falls back to "sys" when the row has no value.
  ''' </summary>
  <DisplayName("UserEdited"), DataAnnotations.Editable(True), Browsable(True), Description("Feld: UserEdited. <sort=28>")> <EntityMemberMetadata(FieldName:="UserEdited", MaxLength:=25), Display(Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  Public ReadOnly Property UserEdited() As String
    Get
      Return GetRowValue("UserEdited", "sys")
    End Get
  End Property


  ''' <summary>
  ''' Alias for Manager marked obsolete with a warning, not an error, so existing callers still
  ''' compile.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)> <[ReadOnly](True), Browsable(False)> Public ReadOnly Property DispositionManager() As DispositionManager
    Get
      Return Manager
    End Get
  End Property


  ''' <summary>
  ''' Returns the instance itself, so a binding or column can refer to the whole row as one property
  ''' value.
  ''' </summary>
  <[ReadOnly](True), Browsable(True)> Public ReadOnly Property Myself() As DispoDoc
    Get
      Return Me
    End Get
  End Property

End Class
