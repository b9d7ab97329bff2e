' DispoShort wraps one row of tblDispoShort as a data-row object whose columns are read and
' written through the base class's GetRowValue and SetRowValue. It also acts as a schedulable
' event: FromDate is built from PlaceDate plus PlaceTimeFrom, and ToDate from PickupDate plus
' PlaceTimeTo. A PropertyChanging handler saves the old start time and start date before they
' change. OnPropertyChanged then uses those saved values to move the end time and the pickup date,
' so the event keeps its length, and it raises change notifications for the derived FromDate,
' ToDate and DisplayText. Validating checks the date and time order before changes are applied.
' The related detail, relation, order-type and priority objects are created or looked up on first
' access and cached through GetRelObject and SetRelObject.
Imports System.ComponentModel
Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls.Dashboard

#Region "DispoShort"
''' <summary>
''' Tabelle: tblDispoShort
''' </summary>
''' <remarks>tablöe for temporary entry in a short form for dispo orders which have to be later to be change to a correct dispo order</remarks>
<DisplayName("")>
<System.ComponentModel.Description("Tabelle: tblDispoShort. tablöe for temporary entry in a short form for dispo orders which have to be later to be change to a correct dispo order")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoShort", DataTableName:="DispoShort", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoShort
    Inherits DataRowObject(Of DispositionManager)
    Implements ISchedulableEvent

#Region "Constructors"
#End Region

#Region "Private Methods"
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Only calls the base constructor; column values are held in the row managed by the base
    ''' class, not in fields of this class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Overrides/Shadows"
    ''' <summary>
    ''' Holds the value PlaceTimeFrom had just before its latest change, captured in the
    ''' PropertyChanging handler. OnPropertyChanged uses only its time of day, to work out the old
    ''' duration between start and end. A null start is captured as DateTime.MinValue, which is
    ''' midnight.
    ''' </summary>
    Private _previousPlaceTimeFrom As Date
    ''' <summary>
    ''' Holds the value PlaceDate had just before its latest change. OnPropertyChanged uses it to
    ''' work out how many days PickupDate trailed the start date, so that gap can be kept.
    ''' </summary>
    Private _previousPlaceDate As Date

    ' The start date and time of the event.
    Public Property FromDate As DateTime Implements ISchedulableEvent.FromDate
        Get
            ' Takes the date part of PlaceDate and adds the time of day of PlaceTimeFrom; the date
            ' part of PlaceTimeFrom is ignored. Example: PlaceDate day D at 00:00 and
            ' PlaceTimeFrom any day at 08:30 give day D at 08:30. If both are null, the result is
            ' DateTime.MinValue.
            Return Me.PlaceDate.GetValueOrDefault().Date.Add(Me.PlaceTimeFrom.GetValueOrDefault().TimeOfDay)
        End Get
        Set(value As DateTime)
            ' Stores the whole value in PlaceTimeFrom, although only its time is read back, and
            ' then the date part in PlaceDate. When change notifications fire for these
            ' assignments, the time change shifts PlaceTimeTo first and the date change then
            ' shifts PickupDate, so the end moves along with the start.
            Me.PlaceTimeFrom = value
            Me.PlaceDate = value.Date
        End Set
    End Property
    ' The start and time of the event.
    Public Property ToDate As DateTime Implements ISchedulableEvent.ToDate
        Get
            ' The end is PickupDate's date plus PlaceTimeTo's time of day. PickupTime is not used
            ' here, so the schedule end follows PlaceTimeTo only. Null parts become
            ' DateTime.MinValue pieces, as in FromDate.
            Return Me.PickupDate.GetValueOrDefault().Date.Add(Me.PlaceTimeTo.GetValueOrDefault().TimeOfDay)
        End Get
        Set(value As DateTime)
            ' Mirrors the FromDate setter: the full value goes into PlaceTimeTo and the date part
            ' into PickupDate. Neither of these assignments triggers the shifting branches in
            ' OnPropertyChanged.
            Me.PlaceTimeTo = value
            Me.PickupDate = value.Date
        End Set
    End Property
    ' A text which will be displayed to the end user.
    ' By not implemeting this property, or returning a null or empty value,
    ' the event text will be taken-from the schedulable's ToString() method.
    Public ReadOnly Property DisplayText As String Implements ISchedulableEvent.DisplayText
        Get
            ' Returns ToString, which is PlaceName1, so the text shown for the event is the first
            ' place name. OnPropertyChanged raises a DisplayText notification when PlaceName1
            ' changes.
            Return Me.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Runs after a column value has changed. It raises notifications for the derived properties
    ''' and may cascade changes to PlaceTimeTo or PickupDate, then raises the notification for the
    ''' changed property itself.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            ' Any of these four columns feeds FromDate or ToDate, so both derived properties are
            ' reported as changed, whichever of the four was edited.
            Case NameOf(PlaceDate), NameOf(PlaceTimeFrom), NameOf(PlaceTimeTo), NameOf(PickupDate)
                MyBase.OnPropertyChanged(NameOf(FromDate))
                MyBase.OnPropertyChanged(NameOf(ToDate))
                ' Runs only when the start time changed on a row with pending changes. It keeps
                ' the start-to-end duration by moving PlaceTimeTo by the same amount as the start.
                ' Assigning PlaceTimeTo re-enters this method with PlaceTimeTo as the name, which
                ' only raises the FromDate and ToDate notifications, so the assignment does not
                ' loop.
                If propertyName = NameOf(PlaceTimeFrom) AndAlso Me.HasChanges Then
                    ' An end time at midnight, or a null one, since GetValueOrDefault turns null
                    ' into midnight, counts as unset. It is first set to the old start plus one
                    ' hour, so the shift below produces a one-hour event. Example: old start
                    ' 08:00, end unset, new start 10:00. The end first becomes 09:00, and the next
                    ' line then gives 10:00 plus one hour, which is 11:00.
                    If Me.PlaceTimeTo.GetValueOrDefault().TimeOfDay = TimeSpan.Zero Then
                        Me.PlaceTimeTo = _previousPlaceTimeFrom.Add(TimeSpan.FromHours(1))
                    End If
                    ' New end equals new start plus (old end time of day minus old start time of
                    ' day), so the result carries the new start's date part. Example: old start
                    ' 08:00, old end 10:00, new start 09:30; the end becomes 11:30. If the new
                    ' start is null, the lifted nullable addition yields Nothing, and PlaceTimeTo
                    ' is cleared.
                    Me.PlaceTimeTo = Me.PlaceTimeFrom + (Me.PlaceTimeTo.GetValueOrDefault.TimeOfDay - _previousPlaceTimeFrom.TimeOfDay)
                End If
                ' Runs only when the start date changed on a row with pending changes. It keeps
                ' the gap in days between PlaceDate and PickupDate. Example: the old place date is
                ' day D and pickup is D+3; moving the place date to D+1 moves pickup to D+4.
                If propertyName = NameOf(PlaceDate) AndAlso Me.HasChanges Then
                    ' If PickupDate is null, the nullable subtraction gives Nothing, which becomes
                    ' a gap of zero, so the pickup date is set equal to the new place date. Days
                    ' drops any partial day, so a gap of 2 days and 20 hours counts as 2.
                    Dim daysDifference As Integer = (Me.PickupDate - _previousPlaceDate).GetValueOrDefault(TimeSpan.Zero).Days
                    Me.PickupDate = Me.PlaceDate.GetValueOrDefault.AddDays(daysDifference)
                End If
            ' PlaceName1 is what ToString and DisplayText return, so a change to it is also
            ' reported as a DisplayText change.
            Case NameOf(PlaceName1)
                MyBase.OnPropertyChanged(NameOf(DisplayText))
        End Select

        ' The notification for the property that actually changed is raised last, after the
        ' derived notifications and any cascaded assignments above.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Captures the current start time and start date before they are overwritten.
    ''' OnPropertyChanged needs these old values to compute the duration and the day gap. If this
    ''' handler ran after the new value was stored, the computed shift would be zero. Null values
    ''' are captured as DateTime.MinValue.
    ''' </summary>
    Private Sub DispoShort_PropertyChanging(sender As Object, e As ComponentModel.PropertyChangingEventArgs) Handles MyBase.PropertyChanging
        If e.PropertyName = NameOf(PlaceTimeFrom) Then _previousPlaceTimeFrom = Me.PlaceTimeFrom.GetValueOrDefault
        If e.PropertyName = NameOf(PlaceDate) Then _previousPlaceDate = Me.PlaceDate.GetValueOrDefault
    End Sub

    ''' <summary>
    ''' Liefert eine textuelle Repräsentation des letzten Objektes.
    ''' </summary>
    ''' <returns>A string that represents the current object.</returns>
    Public Overrides Function ToString() As String
        ' Returns the first place name. The PlaceName1 getter falls back to an empty string, so
        ' the display text is not Nothing when the column is empty.
        Return Me.PlaceName1
    End Function

    ''' <summary>
    ''' This function validates the data before applying changed values
    ''' </summary>
    ''' <returns>true or false </returns>
    Protected Overrides Function Validating() As Boolean
        ' Starts true and is only ever set to False, so both checks always run. Each failing check
        ' sets its own column error, and the caller can see both errors at once.
        Dim Result As Boolean = True

        ' Validate - Date
        If Me.PlaceDate.GetValueOrDefault().Date > Me.PickupDate.GetValueOrDefault().Date Then
            ' Compares date parts only. A null date counts as DateTime.MinValue, so a set
            ' PlaceDate with a null PickupDate fails this check, while two null dates pass.
            Result = False
            SetColumnError(DispositionStrings.MsgPickUpDateMustBeGreaterOrEqualPlaceDate, NameOf(PickupDate))
        End If

        ' Validate - Time
        If Me.PlaceDate.GetValueOrDefault().Date = Me.PickupDate.GetValueOrDefault().Date _
        AndAlso Me.PlaceDate.GetValueOrDefault().Add(Me.PlaceTimeFrom.GetValueOrDefault().TimeOfDay) > Me.PickupDate.GetValueOrDefault().Add(Me.PlaceTimeTo.GetValueOrDefault().TimeOfDay) Then
            ' Checked only when both dates fall on the same day. Each date is combined with its
            ' own time of day and the two results are compared. Example: day D, from 10:00, to
            ' 09:00 fails and the error goes on PlaceTimeTo; equal times pass.
            Result = False
            SetColumnError(DispositionStrings.MsgPlaceTimeToMustBeGreaterOrEqualPlaceTimeFrom, NameOf(PlaceTimeTo))
        End If


        ' False when at least one of the checks above set a column error, otherwise True.
        Return Result
    End Function

    ''' <summary>
    ''' Reports success without deleting anything related; DispoShortDetails and DispoShortRelations
    ''' are not handled by this override.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Reports success without saving anything related, in the same way as DeleteReferenceData.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

#Region "Properties"
    <DisplayName("Behälter und/oder Artikel")>
    <Browsable(False)>
    Public ReadOnly Property DispoShortDetails As DispoShortDetails
        Get
            ' Creates the details collection, bound to the manager and to this row, on first
            ' access and caches it under the property name. Later calls return the same cached
            ' instance. Unlike the lookups below, it is created even when Manager is Nothing.
            If MyBase.GetRelObject(Of DispoShortDetails)(NameOf(DispoShortDetails)) Is Nothing Then
                MyBase.SetRelObject(NameOf(DispoShortDetails), New DispoShortDetails(MyBase.Manager, Me))
            End If
            Return MyBase.GetRelObject(Of DispoShortDetails)(NameOf(DispoShortDetails))
        End Get
    End Property

    <DisplayName("Table for 1:n relation for parts & objects")>
    <Browsable(False)>
    Public ReadOnly Property DispoShortRelations As DispoShortRelations
        Get
            ' Same create-once-and-cache pattern as DispoShortDetails, for the relations
            ' collection of this row.
            If MyBase.GetRelObject(Of DispoShortRelations)(NameOf(DispoShortRelations)) Is Nothing Then
                MyBase.SetRelObject(NameOf(DispoShortRelations), New DispoShortRelations(MyBase.Manager, Me))
            End If

            Return MyBase.GetRelObject(Of DispoShortRelations)(NameOf(DispoShortRelations))


        End Get
    End Property

#Region "Primary Key"
    ''' <summary>
    ''' Feldname: Key. 
    ''' </summary>
    <DisplayName("Key")>
    <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <DataAnnotations.Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <DataAnnotations.Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' The primary key is read straight from the row. There is no setter, so this class
            ' never assigns the key.
            Return Me.GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

#End Region

#Region "Foreign Key"
    ''' <summary>
    ''' <para>Feldname: DispoOrderTypeKey. Fremdschlüssel Dispopositionstypen (Relation 1:1 aus FK Table: Dispopositionstypen Feldname:Key).</para>
    ''' </summary>
    ''' <value>Dispositiontyp kann jeder Typ aus den Dispotypengelistet werden.</value>
    ''' <returns>Typ in Lab</returns>
    <DisplayName("Kurzerfassungstyp")>
    <System.ComponentModel.Description("Feld: DispoOrderTypeKey. <caption=Kurzerfassungstyp> <fielduse=mand> <prompt=Kurzerfassungstyp> <sort=2>")>
    <DataAnnotations.Display(Name:="Kurzerfassungstyp", ShortName:="Kurzerfassungstyp", Prompt:="Kurzerfassungstyp", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DispoOrderTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)>
    <DataAnnotations.Required()>
    <Browsable(False)>
    Public Property DispoOrderTypeKey As Guid?
        Get
            ' Reads the foreign key from the row; Nothing when the column is empty.
            Return Me.GetRowValue(Of Guid?)(NameOf(DispoOrderTypeKey))
        End Get
        Set(value As Guid?)
            ' The third argument names DispoOrderType, the navigation property that depends on
            ' this key, and passes it along with the new value.
            Me.SetRowValue(NameOf(DispoOrderTypeKey), value, NameOf(DispoOrderType))
        End Set
    End Property
    <DisplayName("Kurzerfassungstyp")>
    <System.ComponentModel.Description("Feld: DispoOrderTypeKey. <caption=Kurzerfassungstyp> <fielduse=mand> <prompt=Kurzerfassungstyp> <sort=2>")>
    <DataAnnotations.Display(Name:="Kurzerfassungstyp", ShortName:="Kurzerfassungstyp", Prompt:="Kurzerfassungstyp", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DispoOrderTypeKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)>
    <DataAnnotations.Required()>
    <Browsable(True)>
    Public ReadOnly Property DispoOrderType As DispoOrderType
        Get
            ' On a cache miss with no Manager, returns Nothing and caches nothing, so a later
            ' access after a manager is attached can still resolve. Otherwise it looks up the item
            ' by Key in Manager.DispoOrderTypes and caches the result. If the lookup finds
            ' nothing, the cache still reads as Nothing, and the lookup is repeated on every
            ' access.
            If MyBase.GetRelObject(Of DispoOrderType)(NameOf(DispoOrderType)) Is Nothing Then
                If MyBase.Manager Is Nothing Then Return Nothing
                MyBase.SetRelObject(NameOf(DispoOrderType), MyBase.Manager.DispoOrderTypes.FindItem(NameOf(DispoOrderType.Key), DispoOrderTypeKey))
            End If
            Return MyBase.GetRelObject(Of DispoOrderType)(NameOf(DispoOrderType))
        End Get
    End Property

    ''' <summary>
    ''' <para>Feldname: DispoPrioKey. Fremdschlüssel Dispopositionstypen (Relation 1:n aus FK Table: Dispopositionstypen Feldname:Key).</para>
    ''' </summary>
    <DisplayName("Kurzerfassungsprio")>
    <System.ComponentModel.Description("Feld: DispoPrioKey. <caption=Kurzerfassungsprio> <fielduse=mand> <prompt=Kurzerfassungsprio> <sort=3>")>
    <DataAnnotations.Display(Name:="Kurzerfassungsprio", ShortName:="Kurzerfassungsprio", Prompt:="Kurzerfassungsprio", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DispoPrioKey", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoPrios", PkFieldName:="Key")>
    <DataAnnotations.Editable(False)>
    <DataAnnotations.Required()>
    <Browsable(False)>
    Public Property DispoPrioKey As Guid?
        Get
            ' Reads the priority foreign key from the row; Nothing when the column is empty.
            Return Me.GetRowValue(Of Guid?)(NameOf(DispoPrioKey))
        End Get
        Set(value As Guid?)
            ' Passes the DispoPrio name along with the value, as DispoOrderTypeKey does for
            ' DispoOrderType.
            Me.SetRowValue(NameOf(DispoPrioKey), value, NameOf(DispoPrio))
        End Set
    End Property
    <DisplayName("Kurzerfassungsprio")>
    <System.ComponentModel.Description("Feld: DispoPrioKey. <caption=Kurzerfassungsprio> <fielduse=mand> <prompt=Kurzerfassungsprio> <sort=3>")>
    <DataAnnotations.Display(Name:="Kurzerfassungsprio", ShortName:="Kurzerfassungsprio", Prompt:="Kurzerfassungsprio", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DispoPrioKey", Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoPrios", PkFieldName:="Key")>
    <DataAnnotations.Editable(True)>
    <DataAnnotations.Required()>
    <Browsable(True)>
    Public ReadOnly Property DispoPrio As DispoPrio
        Get
            ' Same lookup and caching as DispoOrderType, against Manager.DispoPrios. It returns
            ' Nothing when there is no manager or no match.
            If MyBase.GetRelObject(Of DispoPrio)(NameOf(DispoPrio)) Is Nothing Then
                If MyBase.Manager Is Nothing Then Return Nothing
                MyBase.SetRelObject(NameOf(DispoPrio), MyBase.Manager.DispoPrios.FindItem(NameOf(DispoPrio.Key), DispoPrioKey))
            End If
            Return MyBase.GetRelObject(Of DispoPrio)(NameOf(DispoPrio))
        End Get
    End Property
#End Region

#Region "Columns"
    ''' <summary>
    ''' <para>Feldname: PlaceName1. Name 1 des Standortes.</para>
    ''' </summary>
    ''' <value>Name 1.</value>
    ''' <returns>Name 1.</returns>
    <DisplayName("Standortname1")>
    <System.ComponentModel.Description("Feld: PlaceName1. <caption=Standortname1> <fielduse=mand> <prompt=Name 1 des Standortes> <sort=4>")>
    <DataAnnotations.Display(Name:="Standortname1", ShortName:="Standortname1", Prompt:="Name 1 des Standortes", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceName1", Usage:=Usage.Mandatory, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <DataAnnotations.Required()>
    <Browsable(True)>
    Public Property PlaceName1 As String
        Get
            ' Falls back to an empty string, which keeps ToString and DisplayText non-null. The
            ' other text columns below pass no fallback.
            Return Me.GetRowValue(Of String)(NameOf(PlaceName1), "")
        End Get
        Set(value As String)
            ' The value is stored as given; the length limit of 50 is declared only in the
            ' metadata attribute, not checked here.
            Me.SetRowValue(NameOf(PlaceName1), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceName2. Name 2 des Standortes.</para>
    ''' </summary>
    ''' <value>Name 2.</value>
    ''' <returns>Name 2.</returns>
    <DisplayName("Standortname2")>
    <System.ComponentModel.Description("Feld: PlaceName2. <caption=Standortname2> <fielduse=edit> <prompt=Name 2 des Standortes> <sort=5>")>
    <DataAnnotations.Display(Name:="Standortname2", ShortName:="Standortname2", Prompt:="Name 2 des Standortes", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceName2", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceName2 As String
        Get
            ' No fallback value is passed here, unlike PlaceName1, so this getter can return
            ' Nothing.
            Return Me.GetRowValue(Of String)(NameOf(PlaceName2))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PlaceName2), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceName3. Name 3 des Standortes.</para>
    ''' </summary>
    ''' <value>Name 3.</value>
    ''' <returns>Name 3.</returns>
    <DisplayName("Standortname3")>
    <System.ComponentModel.Description("Feld: PlaceName3. <caption=Standortname3> <fielduse=edit> <prompt=Name 3 des Standortes> <sort=6>")>
    <DataAnnotations.Display(Name:="Standortname3", ShortName:="Standortname3", Prompt:="Name 3 des Standortes", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceName3", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceName3 As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(PlaceName3))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PlaceName3), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceStreet. Strasse des Standortes.</para>
    ''' </summary>
    ''' <value>Strasse.</value>
    ''' <returns>Strasse.</returns>
    <DisplayName("Strasse")>
    <System.ComponentModel.Description("Feld: PlaceStreet. <caption=Strasse> <fielduse=edit> <prompt=Strasse des Standortes> <sort=7>")>
    <DataAnnotations.Display(Name:="Strasse", ShortName:="Strasse", Prompt:="Strasse des Standortes", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceStreet As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(PlaceStreet))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PlaceStreet), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceZip. PLZ des Standortes.</para>
    ''' </summary>
    ''' <value>PLZ.</value>
    ''' <returns>PLZ.</returns>
    <DisplayName("Postleitzahl")>
    <System.ComponentModel.Description("Feld: PlaceZip. <caption=Postleitzahl> <fielduse=edit> <prompt=PLZ des Standortes> <sort=8>")>
    <DataAnnotations.Display(Name:="Postleitzahl", ShortName:="Postleitzahl", Prompt:="PLZ des Standortes", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceZip", Usage:=Usage.Edit, MaxLength:=10)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceZip As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(PlaceZip))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PlaceZip), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceName. Ortschaft des Standortes.</para>
    ''' </summary>
    ''' <value>Ortschaft.</value>
    ''' <returns>Ortschaft.</returns>
    <DisplayName("Ortschaft")>
    <System.ComponentModel.Description("Feld: PlaceName. <caption=Ortschaft> <fielduse=edit> <prompt=Ortschaft des Standortes> <sort=9>")>
    <DataAnnotations.Display(Name:="Ortschaft", ShortName:="Ortschaft", Prompt:="Ortschaft des Standortes", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceName", Usage:=Usage.Edit, MaxLength:=65)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceName As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(PlaceName))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PlaceName), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: ProjectNumber. Projektnummer.</para>
    ''' </summary>
    ''' <value>Projektnummer.</value>
    ''' <returns>Projektnummer.</returns>
    <DisplayName("Projektnummer")>
    <System.ComponentModel.Description("Feld: ProjectNumber. <caption=Projektnummer> <fielduse=edit> <prompt=Projektnummer> <sort=10>")>
    <DataAnnotations.Display(Name:="Projektnummer", ShortName:="Projektnummer", Prompt:="Projektnummer", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ProjectNumber", Usage:=Usage.Edit, MaxLength:=25)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property ProjectNumber As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(ProjectNumber))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(ProjectNumber), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: ProjectComment. Projektbemerkungen.</para>
    ''' </summary>
    ''' <value>Bemerkungen zu Projekt.</value>
    ''' <returns>Bemerkungen zu Projekt.</returns>
    <DisplayName("Projektbemerkungen")>
    <System.ComponentModel.Description("Feld: ProjectComment. <caption=Projektbemerkungen> <fielduse=edit> <prompt=Bemerkungen zu Projekt> <sort=11>")>
    <DataAnnotations.Display(Name:="Projektbemerkungen", ShortName:="Projektbemerkungen", Prompt:="Bemerkungen zu Projekt", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ProjectComment", Usage:=Usage.Edit, MaxLength:=2000)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property ProjectComment As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(ProjectComment))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(ProjectComment), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: InvName1. Name 1 für Rechnungsadresse.</para>
    ''' </summary>
    ''' <value>Name 1 Rechnungsadresse.</value>
    ''' <returns>Name 1 Rechnungsadresse.</returns>
    <DisplayName("Rechnunsgsadresse 1")>
    <System.ComponentModel.Description("Feld: InvName1. <caption=Rechnunsgsadresse 1> <fielduse=edit> <prompt=Name 1 für Rechnungsadresse> <sort=12>")>
    <DataAnnotations.Display(Name:="Rechnunsgsadresse 1", ShortName:="Rechnunsgsadresse 1", Prompt:="Name 1 für Rechnungsadresse", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvName1", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property InvName1 As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(InvName1))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(InvName1), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: InvName2. Name 2 für Rechnungsadresse.</para>
    ''' </summary>
    ''' <value>Name 2 Rechnungsadresse.</value>
    ''' <returns>Name 2 Rechnungsadresse.</returns>
    <DisplayName("Rechnunsgsadresse 2")>
    <System.ComponentModel.Description("Feld: InvName2. <caption=Rechnunsgsadresse 2> <fielduse=edit> <prompt=Name 2 für Rechnungsadresse> <sort=13>")>
    <DataAnnotations.Display(Name:="Rechnunsgsadresse 2", ShortName:="Rechnunsgsadresse 2", Prompt:="Name 2 für Rechnungsadresse", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvName2", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property InvName2 As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(InvName2))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(InvName2), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: Invname3. Name 3 für Rechnungsadresse.</para>
    ''' </summary>
    ''' <value>Name 3 Rechnungsadresse.</value>
    ''' <returns>Name 3 Rechnungsadresse.</returns>
    <DisplayName("Rechnunsgsadresse 3")>
    <System.ComponentModel.Description("Feld: Invname3. <caption=Rechnunsgsadresse 3> <fielduse=edit> <prompt=Name 3 für Rechnungsadresse> <sort=14>")>
    <DataAnnotations.Display(Name:="Rechnunsgsadresse 3", ShortName:="Rechnunsgsadresse 3", Prompt:="Name 3 für Rechnungsadresse", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Invname3", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property Invname3 As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(Invname3))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(Invname3), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: InvStreet. Strasse von Rechnungsadresse.</para>
    ''' </summary>
    ''' <value>Strasse Rechnungsadresse.</value>
    ''' <returns>Strasse Rechnungsadresse.</returns>
    <DisplayName("Strasse")>
    <System.ComponentModel.Description("Feld: InvStreet. <caption=Strasse> <fielduse=edit> <prompt=Strasse der Rechnungsadresse> <sort=15>")>
    <DataAnnotations.Display(Name:="Strasse", ShortName:="Strasse", Prompt:="Strasse der Rechnungsadresse", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvStreet", Usage:=Usage.Edit, MaxLength:=50)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property InvStreet As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(InvStreet))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(InvStreet), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: InvPlaceZip. PLZ für Rechnungsadresse</para>
    ''' </summary>
    ''' <value>PLZ für Rechnungsadresse.</value>
    ''' <returns>PLZ für Rechnungsadresse.</returns>
    <DisplayName("Postleitzahl")>
    <System.ComponentModel.Description("Feld: InvPlaceZip. <caption=Postleitzahl> <fielduse=edit> <prompt=PLZ für Rechnungsadresse> <sort=16>")>
    <DataAnnotations.Display(Name:="Postleitzahl", ShortName:="Postleitzahl", Prompt:="PLZ für Rechnungsadresse", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvPlaceZip", Usage:=Usage.Edit, MaxLength:=10)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property InvPlaceZip As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(InvPlaceZip))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(InvPlaceZip), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: InvPlace. Ortschaft der Rechnungsadresse.</para>
    ''' </summary>
    ''' <value>Ortschaft der Rechnungsadresse.</value>
    ''' <returns>Ortschaft der Rechnungsadresse.</returns>
    <DisplayName("Ortschaft")>
    <System.ComponentModel.Description("Feld: InvPlace. <caption=Ortschaft> <fielduse=edit> <prompt=Ortschaft der Rechnungsadresse> <sort=17>")>
    <DataAnnotations.Display(Name:="Ortschaft", ShortName:="Ortschaft", Prompt:="Ortschaft der Rechnungsadresse", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvPlace", Usage:=Usage.Edit, MaxLength:=65)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property InvPlace As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(InvPlace))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(InvPlace), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: Emptying. Leeren des Objektes.</para>
    ''' </summary>
    ''' <value>Empty checkbox. For Liters = yes. For layered packing = no</value>
    ''' <returns>Empty.</returns>
    <DisplayName("Leeren")>
    <System.ComponentModel.Description("Feld: Emptying. <caption=Leeren> <fielduse=edit> <prompt=Lerren des Objektes> <sort=18>")>
    <DataAnnotations.Display(Name:="Leeren", ShortName:="Leeren", Prompt:="Lerren des Objektes", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Emptying", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property Emptying As Boolean
        Get
            ' Falls back to False when the column holds no value, as the other Boolean columns
            ' below do.
            Return Me.GetRowValue(Of Boolean)(NameOf(Emptying), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(NameOf(Emptying), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: Changing. Wechseln des Objektes.</para>
    ''' </summary>
    ''' <value>No swap yes for containers. Not for parts</value>
    ''' <returns>Changing.</returns>
    <DisplayName("Wechseln")>
    <System.ComponentModel.Description("Feld: Changing. <caption=Wechseln> <fielduse=edit> <prompt=Wehcseln des Objektes> <sort=19>")>
    <DataAnnotations.Display(Name:="Wechseln", ShortName:="Wechseln", Prompt:="Wehcseln des Objektes", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Changing", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property Changing As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(Changing), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(NameOf(Changing), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceIt. Stellen des Objektes.</para>
    ''' </summary>
    ''' <value>Mutually exclusive with The take.</value>
    ''' <returns>Stellen.</returns>
    <DisplayName("Stellen")>
    <System.ComponentModel.Description("Feld: PlaceIt. <caption=Stellen> <fielduse=edit> <prompt=Stellen des Objektes> <sort=20>")>
    <DataAnnotations.Display(Name:="Stellen", ShortName:="Stellen", Prompt:="Stellen des Objektes", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceIt", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceIt As Boolean
        Get
            ' Stored independently of GetBack; nothing in this class enforces that only one of the
            ' two is set.
            Return Me.GetRowValue(Of Boolean)(NameOf(PlaceIt), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(NameOf(PlaceIt), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: GetBack. Abholen des Objektes.</para>
    ''' </summary>
    ''' <value>Mutually exclusive with putting. Typetypically with layered packing (here it is reversed as "absent"</value>
    ''' <returns>Abholen</returns>
    <DisplayName("Abholen")>
    <System.ComponentModel.Description("Feld: GetBack. <caption=Abholen> <fielduse=edit> <prompt=Abholen des Objektes> <sort=21>")>
    <DataAnnotations.Display(Name:="Abholen", ShortName:="Abholen", Prompt:="Abholen des Objektes", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="GetBack", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property GetBack As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(GetBack), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(NameOf(GetBack), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceDate. Stelldatum des Objektes (date part).</para>
    ''' </summary>
    ''' <value>Stelldatum.</value>
    ''' <returns>Stelldatum.</returns>
    <DisplayName("Stelldatum")>
    <System.ComponentModel.Description("Feld: PlaceDate. <caption=Stelldatum> <fielduse=edit> <prompt=Stelldatum des Objektes> <sort=22>")>
    <DataAnnotations.Display(Name:="Stelldatum", ShortName:="Stelldatum", Prompt:="Stelldatum des Objektes", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceDate As Date?
        Get
            ' Date part used by FromDate. Changing it moves PickupDate through the day-gap logic
            ' in OnPropertyChanged.
            Return Me.GetRowValue(Of Date?)(NameOf(PlaceDate))
        End Get
        Set(value As Date?)
            Me.SetRowValue(NameOf(PlaceDate), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceTimeFrom. Stelldatum von Zeit (time part).</para>
    ''' </summary>
    ''' <value>Stelle von Zeit.</value>
    ''' <returns>Stelle von Zeit.</returns>
    <DisplayName("Stelldatum von")>
    <System.ComponentModel.Description("Feld: PlaceTimeFrom. <caption=Stelldatum von> <fielduse=edit> <prompt=Stelldatum von Zeit> <sort=23>")>
    <DataAnnotations.Display(Name:="Stelldatum von", ShortName:="Stelldatum von", Prompt:="Stelldatum von Zeit", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceTimeFrom", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceTimeFrom As Date?
        Get
            Return Me.GetRowValue(Of Date?)(NameOf(PlaceTimeFrom))
        End Get
        Set(value As Date?)
            ' Only the time of day is read back by FromDate and Validating. Changing it moves
            ' PlaceTimeTo through OnPropertyChanged.
            Me.SetRowValue(NameOf(PlaceTimeFrom), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PlaceTimeTo. Stelldatum bis Zeit (time part).</para>
    ''' </summary>
    ''' <value>Stelle von Zeit.</value>
    ''' <returns>Stelle von Zeit.</returns>
    <DisplayName("Stelldatum bis")>
    <System.ComponentModel.Description("Feld: PlaceTimeTo. <caption=Stelldatum bis> <fielduse=edit> <prompt=Stelldatum bis Zeit> <sort=24>")>
    <DataAnnotations.Display(Name:="Stelldatum bis", ShortName:="Stelldatum bis", Prompt:="Stelldatum bis Zeit", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PlaceTimeTo", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PlaceTimeTo As Date?
        Get
            ' Time of day used as the end time of the schedule in ToDate. It is also rewritten
            ' automatically whenever PlaceTimeFrom changes.
            Return Me.GetRowValue(Of Date?)(NameOf(PlaceTimeTo))
        End Get
        Set(value As Date?)
            Me.SetRowValue(NameOf(PlaceTimeTo), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PickupDate. Abholdatum bis.</para>
    ''' </summary>
    ''' <value>Abholdatum.</value>
    ''' <returns>Abholdatum.</returns>
    <DisplayName("Abholdatum bis")>
    <System.ComponentModel.Description("Feld: PickupDate. <caption=Abholdatum bis> <fielduse=edit> <prompt=Abholdatum> <sort=25>")>
    <DataAnnotations.Display(Name:="Abholdatum bis", ShortName:="Abholdatum bis", Prompt:="Abholdatum", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PickupDate", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PickupDate As Date?
        Get
            ' Date part used as the end date in ToDate. It is rewritten automatically to keep its
            ' day gap when PlaceDate changes.
            Return Me.GetRowValue(Of Date?)(NameOf(PickupDate))
        End Get
        Set(value As Date?)
            Me.SetRowValue(NameOf(PickupDate), value)
        End Set
    End Property


    ''' <summary>
    ''' <para>Feldname: PickupTime. Abholzeit.</para>
    ''' </summary>
    ''' <value>Abholzeit.</value>
    ''' <returns>Abholzeit.</returns>
    <DisplayName("Abholdzeit")>
    <System.ComponentModel.Description("Feld: PickupTime. <caption=Abholdzeit> <fielduse=edit> <prompt=Abholzeit> <sort=26>")>
    <DataAnnotations.Display(Name:="Abholdzeit", ShortName:="Abholdzeit", Prompt:="Abholzeit", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PickupTime", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PickupTime As Date?
        Get
            ' Not used by ToDate or Validating; the schedule end takes its time from PlaceTimeTo
            ' instead.
            Return Me.GetRowValue(Of Date?)(NameOf(PickupTime))
        End Get
        Set(value As Date?)
            Me.SetRowValue(NameOf(PickupTime), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PickupPlace. Abholdatumstandort.</para>
    ''' </summary>
    ''' <value>Abholdatumstandort.</value>
    ''' <returns>Abholdatumstandort.</returns>
    <DisplayName("Abholdatum")>
    <System.ComponentModel.Description("Feld: PickupPlace. <caption=Abholdatum> <fielduse=edit> <prompt=Abholstandort> <sort=27>")>
    <DataAnnotations.Display(Name:="Abholdatum", ShortName:="Abholdatum", Prompt:="Abholstandort", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PickupPlace", Usage:=Usage.Edit, MaxLength:=500)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PickupPlace As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(PickupPlace))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(PickupPlace), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PrePayment. Vorauszahlung.</para>
    ''' </summary>
    ''' <value>Vorauszahlung checkbox.</value>
    ''' <returns>Vorauszahlung.</returns>
    <DisplayName("Vorauszahlung")>
    <System.ComponentModel.Description("Feld: PrePayment. <caption=Vorauszahlung> <fielduse=edit> <prompt=Vorauszahlung> <sort=28>")>
    <DataAnnotations.Display(Name:="Vorauszahlung", ShortName:="Vorauszahlung", Prompt:="Vorauszahlung", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrePayment", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PrePayment As Boolean
        Get
            Return Me.GetRowValue(Of Boolean)(NameOf(PrePayment), False)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(NameOf(PrePayment), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: PrePaymentAmt. Vorauszahlungbetrag.</para>
    ''' </summary>
    ''' <value>Vorauszahlungbetrag.</value>
    ''' <returns>Vorauszahlungbetrag.</returns>
    <DisplayName("Vorauszahlungbetrag")>
    <System.ComponentModel.Description("Feld: PrePaymentAmt. <caption=Vorauszahlungbetrag> <fielduse=edit> <prompt=Vorauszahlungbetrag> <sort=29>")>
    <DataAnnotations.Display(Name:="Vorauszahlungbetrag", ShortName:="Vorauszahlungbetrag", Prompt:="Vorauszahlungbetrag", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrePaymentAmt", Usage:=Usage.Edit)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property PrePaymentAmt As Single
        Get
            ' Falls back to 0 when the column holds no value; the amount is stored as Single.
            Return Me.GetRowValue(Of Single)(NameOf(PrePaymentAmt), 0)
        End Get
        Set(value As Single)
            Me.SetRowValue(NameOf(PrePaymentAmt), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: DispoShortComment. Bemerkungen zur Kurzdispoerfassung.</para>
    ''' </summary>
    ''' <value>Bemerkungen zur Kurzdispoerfassung.</value>
    ''' <returns>Bemerkungen zur Kurzdispoerfassung.</returns>
    <DisplayName("Bemerkungen")>
    <System.ComponentModel.Description("Feld: DispoShortComment. <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen zur Kurzdispoerfassung> <sort=30>")>
    <DataAnnotations.Display(Name:="Bemerkungen", ShortName:="Bemerkungen", Prompt:="Bemerkungen zur Kurzdispoerfassung", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DispoShortComment", Usage:=Usage.Edit, MaxLength:=3500)>
    <DataAnnotations.Editable(True)>
    <Browsable(True)>
    Public Property DispoShortComment As String
        Get
            Return Me.GetRowValue(Of String)(NameOf(DispoShortComment))
        End Get
        Set(value As String)
            Me.SetRowValue(NameOf(DispoShortComment), value)
        End Set
    End Property

    ''' <summary>
    ''' <para>Feldname: DateEdited. Aenderungsdatum.</para>
    ''' </summary>
    ''' <value>Aenderungsdatum.</value>
    ''' <returns>Aenderungsdatum.</returns>
    <DisplayName("Aenderungsdatum")>
    <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=32>")>
    <DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read only, with the column name given as a literal rather than through NameOf. It
            ' falls back to the fixed date given here when the column holds no value.
            Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    ''' <summary>
    ''' <para>Feldname: UserEdited. Erfasser</para>
    ''' </summary>
    ''' <value>Erfasser.</value>
    ''' <returns>Erfasser.</returns>
    <DisplayName("Erfasser")>
    <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=33>")>
    <DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <DataAnnotations.Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read only; falls back to the text "sys" when the column holds no value.
            Return Me.GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property

#End Region

#Region "Obsolete Properties"
    ''' <summary>
    ''' Gets the Token Manager on which the current schema is based.
    ''' </summary>
    ''' <value>The data source.</value>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            ' Returns the same object as Manager, typed as DispositionManager by the generic base
            ' class.
            Return Me.Manager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns this instance itself, so the whole row can be reached as a read-only property value,
    ''' for example by binding.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As DispoShort
        Get
            Return Me
        End Get
    End Property
#End Region

End Class
#End Region
