' Defines the cached table classes for cleaned-container records and for the container-type
' statistics that tie barcode and RFID ids to a container type, built on the library's Table and
' DataRowObject bases. Cleaneds turns its constructor arguments (tour plus day, date range,
' address, tour, or tour-address link) into a filter string and a sort order for the base table,
' then answers lookups by scanning the rows loaded. When built for a tour or tour-address link it
' keeps that object as a named parent, and items inserted later are stamped with its key.
' CleanedStatistic derives ObjectIdMan from the chosen object type and stamps SavedDate on edits.
' Its validation asks the manager's CleanedStatistics list whether the barcode occurs more than
' once.
Option Explicit On

Imports System.ComponentModel
Imports System.Globalization
Imports System.Linq

Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Api.Common
Imports Api.Parts
Imports Api.Address
Imports System.Text
Imports Gallanix.Dal
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Collection of cleaned-container rows for one ContainersCleaningManager. Which rows it holds
''' depends only on the filter expression each constructor hands to the base table.
''' </summary>
<DisplayName("Containerreinigungen")>
<Description("Tabelle: tblCleaned. Table to store the actual cleaned containers back from tour")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCleaned",
                     DataTableName:="Cleaned",
                     ConflictOption:=Data.ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
Public Class Cleaneds
    Inherits Table(Of Cleaned, ContainersCleaningManager)

#Region "Properties"

    Private ReadOnly _LoadLocation As ToursAdr

    Private ReadOnly _SelectedCleanDate As Date

#End Region   'Properties

#Region "Constructors"
    ''' <summary>
    ''' Loads one tour's cleanings for a single calendar day, newest first. The day is kept in
    ''' SelectedCleanDate.
    ''' </summary>
    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal tour As Tour, ByVal cleanDate As Date)
        MyBase.New(parent, Nothing, CreateFilter(tour, cleanDate), "CleanDate DESC")
        Me._SelectedCleanDate = cleanDate

    End Sub
    ''' <summary>
    ''' Builds a filter that matches the tour key and a half-open day window [midnight, next
    ''' midnight). For example, a cleanDate at 14:30 becomes CleanDate &gt;= that day 00:00:00 AND
    ''' CleanDate &lt; the following day 00:00:00, so every time on that day matches.
    ''' </summary>
    Private Shared Function CreateFilter(ByVal tour As Tour,
                                        ByVal cleanDate As Date) As String
        ' Checked here because the filter is built before the base constructor runs, so tour.Key
        ' would otherwise fail with a bare NullReferenceException.
        If tour Is Nothing Then Throw New ArgumentNullException("tour")
        ' Drops the time part so the window always starts at midnight, whatever time the caller
        ' passed in.
        Dim cd As Date = cleanDate.Date
        Dim sb As New Text.StringBuilder
        sb.Append("(TourKey = '")
        sb.Append(tour.Key.ToString())
        sb.Append("')")
        sb.Append(" AND ")
        sb.Append("(CleanDate >= '")
        ' Formats with the invariant culture so the date literal in the filter text is the same on
        ' every machine, whatever the current culture.
        sb.Append(cd.ToString(DateTimeFormatInfo.InvariantInfo))
        sb.Append("' AND ")
        sb.Append("CleanDate < '")
        ' The upper bound is exclusive; using the next midnight includes records late in the day
        ' without listing an end-of-day time.
        sb.Append(cd.AddDays(1).ToString(DateTimeFormatInfo.InvariantInfo))
        sb.Append("')")
        Return sb.ToString
    End Function

    Friend Sub New(ByVal parent As ContainersCleaningManager,
                   ByVal dateFrom As Date, ByVal dateTo As Date)
        ' Loads every cleaning across a date range, oldest first.
        MyBase.New(parent, Nothing, CreateFilter(dateFrom, dateTo), "CleanDate")
    End Sub
    ''' <summary>
    ''' Both ends are whole days and both are inclusive. For example, dateFrom and dateTo on the
    ''' same day give one full-day window; a dateTo before dateFrom gives a filter that matches
    ''' nothing.
    ''' </summary>
    Private Shared Function CreateFilter(ByVal dateFrom As Date,
                                         ByVal dateTo As Date) As String
        Dim sb As New Text.StringBuilder
        sb.Append("(CleanDate >= '")
        sb.Append(dateFrom.Date.ToString(DateTimeFormatInfo.InvariantInfo))
        sb.Append("' AND ")
        sb.Append("CleanDate < '")
        ' Adding one day to the truncated dateTo makes the last day count in full under the strict
        ' less-than.
        sb.Append(dateTo.Date.AddDays(1).ToString(DateTimeFormatInfo.InvariantInfo))
        sb.Append("')")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Loads every cleaning recorded for one address, newest first, across all tours and dates.
    ''' </summary>
    Friend Sub New(ByVal parent As ContainersCleaningManager, ByVal adrKey As Guid)
        MyBase.New(parent, Nothing, CreateFilterStringByAddress(adrKey), "CleanDate DESC")
    End Sub
    ''' <summary>
    ''' The Guid is written in its default hyphenated form between quotes. No null check is needed
    ''' because Guid is a value type; Guid.Empty is used as given.
    ''' </summary>
    Private Shared Function CreateFilterStringByAddress(ByVal adrKey As Guid) As String
        Dim sb As New Text.StringBuilder
        sb.Append("(")
        sb.Append("AdrKey")
        sb.Append(" = '")
        sb.Append(adrKey.ToString)
        sb.Append("')")
        Return sb.ToString
    End Function

#End Region   'Constructors

#Region "Methods"

    Public ReadOnly Property LoadLocation() As ToursAdr
        Get
            Return Me._LoadLocation
        End Get
    End Property

    Public ReadOnly Property SelectedCleanDate() As Date
        Get
            Return Me._SelectedCleanDate
        End Get
    End Property

    ''' <summary>
    ''' Returns the first loaded row that matches tour, address, object type, calendar day and scan
    ''' id. The first row follows the current sort order of the list.
    ''' </summary>
    Public Function Find(ByVal tourKey As Guid,
                         ByVal adrKey As Guid,
                         ByVal objectTypeKey As Guid,
                         ByVal cleanDate As Date,
                         ByVal scanId As String) As Cleaned
        ' Skips building the LINQ query when nothing is loaded; the result is the same Nothing
        ' either way.
        If Me.Count = 0 Then Return Nothing
        ' Only the date part of CleanDate is compared, so any time on the same day matches. The
        ' scan id comparison uses the current culture and ignores case, and two Nothing ids count
        ' as equal.
        Return Me.Where(Function(itm) itm.TourKey = tourKey AndAlso itm.AdrKey = adrKey AndAlso itm.ObjectTypeKey = objectTypeKey AndAlso itm.CleanDate.Date.Equals(cleanDate.Date) AndAlso String.Equals(itm.CleanID, scanId, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Prueft ob in den geladenen Daten ein Datensatz vorhanden ist, dessen CleanID und CleanDate uebereinstimmen. Optional kann per Param. excludeKey verhindert werden, dass der damit uebereinstimmende Satz als Match gezaehlt wird.
    ''' </summary>
    ''' <param name="scanId"></param>
    ''' <param name="cleanDate"></param>
    ''' <param name="excludeKey"></param>
    ''' <returns></returns>
    Friend Function Exists(ByVal scanId As String,
                   ByVal cleanDate As Date,
                   Optional ByVal excludeKey As Guid = Nothing) As Boolean
        ' A blank or whitespace-only scanId never counts as a duplicate, so rows without a scan id
        ' are not reported as clashing.
        If String.IsNullOrWhiteSpace(scanId) Then Return False
        If Me.Count = 0 Then Return False
        ' The default excludeKey is Guid.Empty, since Nothing for a Guid is its zero value. So,
        ' unless a key is passed, only rows whose own Key is empty are left out. Pass the row's
        ' own key when checking an edited row against the others.
        If Me.Where(Function(itm) String.Equals(itm.CleanID, scanId, StringComparison.CurrentCultureIgnoreCase) AndAlso itm.CleanDate.Date.Equals(cleanDate.Date) AndAlso itm.Key <> excludeKey).Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Sucht in den geladenen Daten nach einem Datensatz, dessen CleanID und CleanDate uebereinstimmen. Optional kann per Param. excludeKey verhindert werden, dass der damit uebereinstimmende Satz als Match gezaehlt wird. 
    ''' </summary>
    ''' <param name="scanId"></param>
    ''' <param name="cleanDate"></param>
    ''' <param name="excludeKey"></param>
    ''' <returns></returns>
    Friend Function Find(ByVal scanId As String,
                   ByVal cleanDate As Date,
                   Optional ByVal excludeKey As Guid = Nothing) As Cleaned
        ' Same predicate as Exists, but returns the first matching row instead of a flag; returns
        ' Nothing for a blank scanId or an empty list.
        If String.IsNullOrWhiteSpace(scanId) Then Return Nothing
        If Me.Count = 0 Then Return Nothing
        Return Me.Where(Function(itm) String.Equals(itm.CleanID, scanId, StringComparison.CurrentCultureIgnoreCase) AndAlso itm.CleanDate.Date.Equals(cleanDate.Date) AndAlso itm.Key <> excludeKey).FirstOrDefault
    End Function

#End Region   'Methods

#Region "Custom-Constructors"

    Friend Sub New(ByVal manager As ContainersCleaningManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Passes noLoadData straight to the base table, which decides from it whether rows are fetched
    ''' now.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, String.Empty)
    End Sub

    ''' <summary>
    ''' Builds the list from the getList delegate instead of a filter string. sourceList is passed
    ''' to the base as its DataTableObject type.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal getList As Func(Of IEnumerable(Of Cleaned)),
                   ByVal sort As String,
                   ByVal sourceList As Cleaneds)
        MyBase.New(manager, getList, sort, DirectCast(sourceList, DataTableObject(Of Cleaned)))
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal getList As Func(Of IEnumerable(Of Cleaned)),
                   ByVal sourceList As Cleaneds)
        MyBase.New(manager, getList, String.Empty, DirectCast(sourceList, DataTableObject(Of Cleaned)))
    End Sub

    ''' <summary>
    ''' Filters on the tour key and records the tour as the named parent "Tour". The Tour property
    ''' and InsertItemCore read that parent back. A Nothing tour fails at tour.Key.
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal tour As Tour)
        MyBase.New(manager, Nothing, String.Concat("([TourKey] = '", tour.Key.ToString, "')"), String.Empty)
        ' Set after the base constructor because Me is only usable once the base has run; later
        ' reads of Tour depend on this registration.
        Me.SetParentObj(Of Tour)("Tour", tour)
    End Sub

    ''' <summary>
    ''' Same pattern as the tour constructor, keyed on the tour-address link and registered as
    ''' parent "ContToAdrTour".
    ''' </summary>
    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal contToAdrTour As ContToAdrTour)
        MyBase.New(manager, Nothing, String.Concat("([ContToAdrTourKey] = '", contToAdrTour.Key.ToString, "')"), String.Empty)
        Me.SetParentObj(Of ContToAdrTour)("ContToAdrTour", contToAdrTour)
    End Sub

    ''' <summary>
    ''' Returns the tour given to the tour constructor. For a list built by any other constructor it
    ''' gives whatever GetParentObj returns when no "Tour" parent was set.
    ''' </summary>
    Friend ReadOnly Property Tour() As Tour
        Get
            Return Me.GetParentObj(Of Tour)("Tour")
        End Get
    End Property

    Friend ReadOnly Property ContToAdrTour() As ContToAdrTour
        Get
            Return Me.GetParentObj(Of ContToAdrTour)("ContToAdrTour")
        End Get
    End Property

#End Region 'Custom-Constructors

#Region "Custom-Properties"
    ''' <summary>
    ''' Kept as an alias for Manager. The Obsolete attribute's error flag is False, so existing
    ''' callers get a deprecation warning, not a build error.
    ''' </summary>
    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
        Get
            Return Me.Manager
        End Get
    End Property
#End Region      'Custom-Properties

#Region "Custom-Methods"

    ''' <summary>
    ''' Linear scan by primary key; it returns Nothing both for an empty list and for a key that is
    ''' not loaded.
    ''' </summary>
    Public Function ItemByPk(ByVal key As Guid) As Cleaned
        If Me.Count <= 0 Then Return Nothing
        Return Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault
    End Function

    ''' <summary>
    ''' Stamps each new row with the parent's keys before the base stores it, so a row added to a
    ''' tour-bound or link-bound list belongs to that parent without the caller setting the keys.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As Cleaned)
        If item IsNot Nothing Then
            ' Only lists created with a tour parent overwrite TourKey; for other lists the
            ' caller's value is left as it is.
            If Me.Tour IsNot Nothing Then
                item.TourKey = Me.Tour.Key
            End If
            ' Runs independently of the tour check, so a list with both parents would set both
            ' keys.
            If Me.ContToAdrTour IsNot Nothing Then item.ContToAdrTourKey = Me.ContToAdrTour.Key
        End If
        ' The base insert runs in every case, including a Nothing item, which is passed on
        ' unchanged.
        MyBase.InsertItemCore(index, item)
    End Sub
#End Region 'Custom-Methods

End Class

''' <summary>
''' Row type for the container-type statistics table. Each row ties a barcode id, and optionally an
''' RFID id, to one object type.
''' </summary>
<DisplayName("Containertypenstatistik")>
<Description("Tabelle: tblCleanedStatistics. Table used as statistics as well as to localize which ID (Barcode or Rfid) belongs to which container type")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCleanedStatistics",
                     DataTableName:="CleanedStatistics",
                     ConflictOption:=Data.ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
Public Class CleanedStatistic
    Inherits DataRowObject(Of ContainersCleaningManager)

#Region "Construction"

    Public Sub New()
        ' nop
    End Sub

#End Region ' Construction

#Region "Methods"

    ''' <summary>
    ''' Runs before the base notification, so derived values are already in place when listeners
    ''' hear about the change.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(CleanedStatistic.ObjectTypeKey)
                ' Looks up the selected object type in the parts manager. For example, choosing a
                ' type sets ObjectIdMan to that type's DesType, and a key with no match clears
                ' ObjectIdMan to an empty string.
                Dim objt As Parts.ObjectType = DirectCast(Me.Manager.Application.PartsManager.ObjectTypes, Parts.ObjectTypes).Find(Me.ObjectTypeKey)
                If objt IsNot Nothing Then
                    Me.ObjectIdMan = objt.DesType
                Else
                    Me.ObjectIdMan = String.Empty
                End If
                Exit Select
            ' An edit to any of these user-facing fields stamps SavedDate. A change to
            ' ObjectTypeKey is handled by the case above and does not reach this stamp directly.
            Case NameOf(CleanedStatistic.ObjectType), _
                 NameOf(CleanedStatistic.ObjectIdMan), _
                 NameOf(CleanedStatistic.BarCodeCleanId), _
                 NameOf(CleanedStatistic.RfidCleanId)
                ' Uses local time, not UTC.
                Me.SavedDate = Date.Now
                Exit Select
            Case Else                                             ' NOP
                ' do nothing
        End Select
        ' Always reached, so the base notification fires for every property, handled or not.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' The row shows itself as its manual object id, which is an empty string when unset, because
    ''' that getter falls back to "".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ObjectIdMan
    End Function

#End Region 'Methods

#Region "Custom Code"

    ''' <summary>
    ''' Runs every check instead of stopping at the first failure, so every bad column gets its
    ''' error in one pass; it returns False if any check failed.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim _Valid As Boolean = True

        ' An unset type is reported on the ObjectType column, the one shown in the grid, since
        ' ObjectTypeKey itself is not browsable.
        If Me.ObjectTypeKey = Guid.Empty Then
            Me.SetColumnError(ContainersCleaningStrings.ErrorMustEnterData, NameOf(CleanedStatistic.ObjectType))
            _Valid = False
        End If

        If String.IsNullOrWhiteSpace(Me.BarCodeCleanId) Then
            Me.SetColumnError(ContainersCleaningStrings.ErrorMustEnterData, NameOf(CleanedStatistic.BarCodeCleanId))
            _Valid = False
        End If

        ' Exist reports True only when two or more loaded rows carry this barcode. A single row
        ' with this barcode passes this check.
        If Me.Manager.CleanedStatistics.Exist(Me.BarCodeCleanId) Then
            Me.SetColumnError(String.Format(ContainersCleaningStrings.ErrorBarCodeExists, Me.BarCodeCleanId), NameOf(CleanedStatistic.BarCodeCleanId))
            _Valid = False
        End If

        Return _Valid
    End Function

    ''' <summary>
    ''' Nothing else is deleted along with this row, so the hook only reports success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Nothing else is saved along with this row, so the hook only reports success.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region 'Custom Code

#Region "Properties"

    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <DisplayName("Manuelle Objekt-ID")>
    <Description("Feld: ObjectIdMan. <caption=Manuelle Objekt-ID> <fielduse=edit> <prompt=Manuelle Objekt-ID> <sort=2>")>
    <Display(Name:="Manuelle Objekt-ID", ShortName:="Manuelle Objekt-ID", Prompt:="Manuelle Objekt-ID", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ObjectIdMan", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property ObjectIdMan() As String
        Get
            ' Falls back to an empty string, so callers such as ToString get "" when no value is
            ' stored.
            Return Me.GetRowValue(Of String)("ObjectIdMan", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("ObjectIdMan", value)
        End Set
    End Property

    <DisplayName("Behältertyp")>
    <Description("Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=ddmand> <prompt=Behältertyp> <sort=3>")>
    <Display(Name:="Behältertyp", Description:="Key to objecttypes", ShortName:="Behältertyp", Prompt:="Behältertyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")>
    <Editable(False)>
    <Required>
    <Browsable(False)>
    Public Property ObjectTypeKey() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("ObjectTypeKey")
        End Get
        Set(value As Guid)
            Me.SetRowValue(Of Guid)("ObjectTypeKey", value, "ObjectType")
        End Set
    End Property

    <DisplayName("Behältertyp")>
    <Description("Feld: ObjectTypeKey. Key to objecttypes <caption=Behältertyp> <fielduse=ddmand> <prompt=Behältertyp> <sort=3>")>
    <Display(Name:="Behältertyp", Description:="Key to objecttypes", ShortName:="Behältertyp", Prompt:="Behältertyp", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")>
    <Editable(True)>
    <Required>
    <Browsable(True)>
    Public ReadOnly Property ObjectType() As DataRowObject
        Get
            ' Resolves the object type once and caches it as the related object "ObjectType". Any
            ' missing link in the Manager, Application, PartsManager chain returns Nothing without
            ' caching.
            If Me.GetRelObject(Of DataRowObject)("ObjectType") Is Nothing Then
                If Me.Manager Is Nothing Then Return Nothing
                If Me.Manager.Application Is Nothing Then Return Nothing
                If Me.Manager.Application.PartsManager Is Nothing Then Return Nothing
                ' If FindItem finds no match, the cached value stays Nothing and the lookup is
                ' repeated on the next read.
                Me.SetRelObject("ObjectType", Me.Manager.Application.PartsManager.ObjectTypes.FindItem("Key", Me.ObjectTypeKey))
            End If
            Return Me.GetRelObject(Of DataRowObject)("ObjectType")
        End Get
    End Property

    <DisplayName("Barcode")>
    <Description("Feld: BarCodeCleanId. <caption=Barcode> <fielduse=edit> <prompt=Barcode-ID des Containers> <sort=4>")>
    <Display(Name:="Barcode", ShortName:="Barcode", Prompt:="Barcode-ID des Containers", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="BarCodeCleanId", Usage:=Usage.Edit, MaxLength:=25, IsUnique:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property BarCodeCleanId() As String
        Get
            ' Defaults to an empty string, so Validating's blank check also covers a missing
            ' value.
            Return Me.GetRowValue(Of String)("BarCodeCleanId", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("BarCodeCleanId", value)
        End Set
    End Property

    <DisplayName("Rfid-ID")>
    <Description("Feld: RfidCleanId. <caption=Rfid-ID> <fielduse=edit> <prompt=Rfid-ID des Containers> <sort=5>")>
    <Display(Name:="Rfid-ID", ShortName:="Rfid-ID", Prompt:="Rfid-ID des Containers", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="RfidCleanId", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public Property RfidCleanId() As String
        Get
            ' No default is given here, unlike the barcode getter, so the result for an unset RFID
            ' id is whatever GetRowValue returns without one.
            Return Me.GetRowValue(Of String)("RfidCleanId")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("RfidCleanId", value)
        End Set
    End Property

    <DisplayName("Erstellungsdatum")>
    <Description("Feld: InitialDate. <caption=Erstellungsdatum> <fielduse=view> <prompt=Initialdatum> <sort=6>")>
    <Display(Name:="Erstellungsdatum", ShortName:="Erstellungsdatum", Prompt:="Initialdatum", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InitialDate", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property InitialDate() As Date
        Get
            ' Falls back to the fixed default date given here when no value is stored, so callers
            ' always get a Date.
            Return Me.GetRowValue(Of Date)("InitialDate", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As Date)
            Me.SetRowValue(Of Date)("InitialDate", value)
        End Set
    End Property

    <DisplayName("Mutationsdatum")>
    <Description("Feld: SavedDate. <caption=Mutationsdatum> <fielduse=view> <prompt=Mutationsdatum> <sort=7>")>
    <Display(Name:="Mutationsdatum", ShortName:="Mutationsdatum", Prompt:="Mutationsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SavedDate", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public Property SavedDate() As Date
        Get
            ' Same fixed fallback as InitialDate. The value is written by OnPropertyChanged, not
            ' by the user, since the column is marked non-editable.
            Return Me.GetRowValue(Of Date)("SavedDate", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As Date)
            Me.SetRowValue(Of Date)("SavedDate", value)
        End Set
    End Property

    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=9>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=10>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys" when no user is stored.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the row instance itself as a browsable read-only property.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As CleanedStatistic
        Get
            Return Me
        End Get
    End Property

#End Region 'Properties

End Class

''' <summary>
''' Typed collection of CleanedStatistic rows. Validating uses it to detect repeated barcodes, and
''' it offers lookups by key and by barcode.
''' </summary>
<DisplayName("Containertypenstatistik")>
<Description("Tabelle: tblCleanedStatistics. Table used as statistics as well as to localize which ID (Barcode or Rfid) belongs to which container type")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCleanedStatistics",
             DataTableName:="CleanedStatistics",
             ConflictOption:=Data.ConflictOption.OverwriteChanges,
             FilteringOnServer:=True)>
Public Class CleanedStatistics
    Inherits Table(Of CleanedStatistic, ContainersCleaningManager)

#Region "Custom-Constructors"

    Friend Sub New(ByVal manager As ContainersCleaningManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, String.Empty)
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal getList As Func(Of IEnumerable(Of CleanedStatistic)),
                   ByVal sort As String,
                   ByVal sourceList As CleanedStatistics)
        MyBase.New(manager, getList, sort, DirectCast(sourceList, DataTableObject(Of CleanedStatistic)))
    End Sub

    Friend Sub New(ByVal manager As ContainersCleaningManager,
                   ByVal getList As Func(Of IEnumerable(Of CleanedStatistic)),
                   ByVal sourceList As CleanedStatistics)
        MyBase.New(manager, getList, String.Empty, DirectCast(sourceList, DataTableObject(Of CleanedStatistic)))
    End Sub

#End Region 'Custom-Constructors

#Region "Custom-Properties"

    <Browsable(False), [ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!", False)>
    Public ReadOnly Property ContainersCleaningManager() As ContainersCleaningManager
        Get
            Return Me.Manager
        End Get
    End Property

#End Region 'custom-Properties

#Region "Methods"

    ''' <summary>
    ''' Counts loaded rows whose barcode equals the argument, using ordinal, case-sensitive
    ''' comparison. It returns True only for two or more; for example, one match gives False and two
    ''' give True.
    ''' </summary>
    Friend Function Exist(barCodeCleanId As String) As Boolean
        Return Me.Where(Function(itm) String.Equals(itm.BarCodeCleanId, barCodeCleanId)).Count > 1
    End Function

#End Region 'Methods

#Region "Custom-Methods"
    Public Function ItemByPk(ByVal key As Guid) As CleanedStatistic
        If Me.Count <= 0 Then Return Nothing
        Return Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault
    End Function
    ''' <summary>
    ''' Looks up a row by its barcode, the column marked unique. Object.Equals on strings is ordinal
    ''' and case-sensitive, and a Nothing argument matches a row whose barcode is Nothing.
    ''' </summary>
    Public Function ItemByUk(ByVal barCodeCleanId As String) As CleanedStatistic
        If Me.Count <= 0 Then Return Nothing
        Return Me.Where(Function(itm) Object.Equals(itm.BarCodeCleanId, barCodeCleanId)).FirstOrDefault
    End Function
#End Region 'custom-Methods

End Class
