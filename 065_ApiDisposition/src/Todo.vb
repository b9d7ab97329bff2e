Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls.Dashboard
Imports Gallanix.Dal

<Description("Tabelle: tblTodos. Table for storing todo comments entered by different users")>
<DisplayName("Aktivitäten")>
<GridEditableAttribute(True)>
<EntityClassMetadata(TableName:="tblTodos", DataTableName:="Todos", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Todo
    Inherits DataRowObject(Of DispositionManager)
    Implements ISchedulableEvent

    ''' <summary>
    ''' This is the read-only primary key. There is no setter, so the value comes only from the
    ''' underlying row.
    ''' </summary>
    <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True, FieldName:="Key")>
    <Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Name:="Key", Order:=1, Prompt:="Key", ShortName:="Key")>
    <Browsable(False)>
    <Editable(True)>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <DisplayName("Key")>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    <EntityMemberMetadata(Usage:=Usage.Mandatory,
        MaxLength:=250, FieldName:="TodoText")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Beschreibung", Order:=2, Prompt:="Beschreibung der Aktivität", ShortName:="Beschreibung", Description:="entry describing todo")>
    <Editable(True)>
    <Browsable(True)>
    <Required>
    <Description("Feld: TodoText. entry describing todo <caption=Beschreibung> <fielduse=mand> <prompt=Beschreibung der Aktivität> <sort=2>")>
    <DisplayName("Beschreibung")>
    Public Property TodoText As String
        Get
            ' The empty-string default means callers and the text-blank check in Validating get ""
            ' rather than Nothing when the column has no value.
            Return GetRowValue(Of String)("TodoText", "")
        End Get
        Set(value As String)
            SetRowValue(Of String)("TodoText", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, MaxLength:=5000,
        FieldName:="TodoComment")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Kommentar", Order:=3, Prompt:="Umfassende Erläuterungen", ShortName:="Kommentar", Description:="extensive description")>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: TodoComment. extensive description <caption=Kommentar> <fielduse=edit> <prompt=Umfassende Erläuterungen> <sort=3>")>
    <DisplayName("Kommentar")>
    Public Property TodoComment As String
        Get
            Return GetRowValue(Of String)("TodoComment")
        End Get
        Set(value As String)
            SetRowValue(Of String)("TodoComment", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="NotePrioKey", PkFieldName:="Key", PkTableName:="tblNotePrio")>
    <Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Description:="Priority of entry from tblpriority", Prompt:="Prioriät des Eintrages (1=normal; 2=Dringend; 3=Tief)")>
    <Editable(False)>
    <Browsable(False)>
    <Description("Feld: NotePrioKey. Priority of entry from tblpriority <caption=> <fielduse=hidden;view;edit;mand> <prompt=Prioriät des Eintrages (1=normal; 2=Dringend; 3=Tief)> <sort=4>")>
    <DisplayName("NotePrioKey")>
    Public Property NotePrioKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("NotePrioKey")
        End Get
        Set(value As Guid?)
            ' The third argument names NotePrio, the property resolved from this key, so the
            ' change to the key is tied to that related property.
            SetRowValue(Of Guid?)("NotePrioKey", value,
                                  NameOf(NotePrio))
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Hidden, NoSearch:=True, IsForeignKey:=True, FieldName:="NotePrioKey", PkFieldName:="Key", PkTableName:="tblNotePrio")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Description:="Priority of entry from tblpriority", Prompt:="Prioriät des Eintrages (1=normal; 2=Dringend; 3=Tief)", Order:=4)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: NotePrioKey. Priority of entry from tblpriority <caption=> <fielduse=hidden;view;edit;mand> <prompt=Prioriät des Eintrages (1=normal; 2=Dringend; 3=Tief)> <sort=4>")>
    <DisplayName("NotePrioKey")>
    Public ReadOnly Property NotePrio As DataRowObject
        Get
            ' The related priority is resolved once and cached with SetRelObject. The lookup needs
            ' Manager, its Application and CrmDmsManager all to be present, and returns Nothing as
            ' soon as one is missing. If FindItem finds no row, the cache stays empty, so the
            ' lookup runs again on the next read.
            If GetRelObject(Of DataRowObject)(NameOf(NotePrio)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.CrmDmsManager Is Nothing Then Return Nothing
                SetRelObject(NameOf(NotePrio), Manager.Application.CrmDmsManager.NotePrios.FindItem("Key", NotePrioKey))
            End If
            Return GetRelObject(Of DataRowObject)(NameOf(NotePrio))
        End Get
    End Property

    <EntityMemberMetadata(Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, FieldName:="TodoTypeKey", PkFieldName:="Key", PkTableName:="tblTodoTypes")>
    <Display(AutoGenerateField:=False, AutoGenerateFilter:=False, Name:="Eintragstyp", Prompt:="Typ der Aktivität", ShortName:="Eintragstyp")>
    <Editable(False)>
    <Browsable(False)>
    <Required>
    <Description("Feld: TodoTypeKey. <caption=Eintragstyp> <fielduse=mand> <prompt=Typ der Aktivität> <sort=5>")>
    <DisplayName("Eintragstyp")>
    Public Property TodoTypeKey As Guid?
        Get
            Return GetRowValue(Of Guid?)(NameOf(TodoTypeKey))
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)(NameOf(TodoTypeKey), value, NameOf(TodoType))
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Mandatory, NoSearch:=True, IsForeignKey:=True, FieldName:="TodoTypeKey", PkFieldName:="Key", PkTableName:="tblTodoTypes")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Eintragstyp", Prompt:="Typ der Aktivität", ShortName:="Eintragstyp", Order:=5)>
    <Editable(True)>
    <Browsable(True)>
    <Required>
    <Description("Feld: TodoTypeKey. <caption=Eintragstyp> <fielduse=mand> <prompt=Typ der Aktivität> <sort=5>")>
    <DisplayName("Eintragstyp")>
    Public ReadOnly Property TodoType As TodoType
        Get
            If GetRelObject(Of TodoType)(NameOf(TodoType)) Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject(NameOf(TodoType), Manager.TodoTypes.FindItem("Key", TodoTypeKey))
            End If
            Return GetRelObject(Of TodoType)(NameOf(TodoType))
        End Get
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit,
         FieldName:="ValidFrom")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Gültig von", ShortName:="Gültig von", Prompt:="Gültigkeit von", Description:="entry valid from", Order:=6)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ValidFrom. entry valid from <caption=Gültig von> <fielduse=edit> <prompt=Gültigkeit von> <sort=6>")>
    <DisplayName("Gültig von")>
    Public Property ValidFrom As Date?
        Get
            Return GetRowValue(Of Date?)("ValidFrom")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidFrom", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit,
        FieldName:="ValidFromTime")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Zeit von", ShortName:="Zeit von", Prompt:="Zeit gültig von", Description:="entry valid from time", Order:=7)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ValidFromTime. entry valid from time <caption=Zeit von> <fielduse=edit> <prompt=Zeit gültig von> <sort=7>")>
    <DisplayName("Zeit von")>
    Public Property ValidFromTime As Date?
        Get
            Return GetRowValue(Of Date?)("ValidFromTime")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidFromTime", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit,
        FieldName:="ValidTo")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Gültig bis", ShortName:="Gültig bis", Prompt:="Gültigkeit bis", Description:="entry valid to", Order:=8)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ValidTo. entry valid to <caption=Gültig bis> <fielduse=edit> <prompt=Gültigkeit bis> <sort=8>")>
    <DisplayName("Gültig bis")>
    Public Property ValidTo As Date?
        Get
            Return GetRowValue(Of Date?)("ValidTo")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidTo", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit,
        FieldName:="ValidToTime")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Zeit bis", ShortName:="Zeit bis", Prompt:="Zeit gültig bis", Description:="entry valid to time", Order:=9)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: ValidToTime. entry valid to time <caption=Zeit bis> <fielduse=edit> <prompt=Zeit gültig bis> <sort=9>")>
    <DisplayName("Zeit bis")>
    Public Property ValidToTime As Date?
        Get
            Return GetRowValue(Of Date?)("ValidToTime")
        End Get
        Set(value As Date?)
            SetRowValue(Of Date?)("ValidToTime", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Mandatory, FieldName:="Activ")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Aktiv", ShortName:="Aktiv", Prompt:="Eintrag ist aktiv", Description:="true if activ to show", Order:=10)>
    <Editable(True)>
    <Browsable(True)>
    <Required>
    <Description("Feld: Activ. true if activ to show <caption=Aktiv> <fielduse=mand> <prompt=Eintrag ist aktiv> <sort=10>")>
    <DisplayName("Aktiv")>
    Public Property Activ As Boolean
        Get
            ' A row without a value for Activ reads as active. UserOnly and UsedForDispo, by
            ' contrast, read as False when missing.
            Return GetRowValue(Of Boolean)("Activ", True)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Activ", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="UserOnly")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Benutzerspezifisch", ShortName:="Benutzerspezifisch", Prompt:="Benutzerspezifischer Eintrag nur sichtbar für Benutzer", Description:="true if only shown for User", Order:=11)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: UserOnly. true if only shown for User <caption=Benutzerspezifisch> <fielduse=edi> <prompt=Benutzerspezifischer Eintrag nur sichtbar für Benutzer> <sort=11>")>
    <DisplayName("Benutzerspezifisch")>
    Public Property UserOnly As Boolean
        Get
            Return GetRowValue(Of Boolean)("UserOnly", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("UserOnly", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.Edit, FieldName:="UsedForDispo")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=True, Name:="Dispo", ShortName:="Dispo", Prompt:="Eintrag ist in Dispo verwendet", Description:="true if used shown used in dispo", Order:=12)>
    <Editable(True)>
    <Browsable(True)>
    <Description("Feld: UsedForDispo. true if used shown used in dispo <caption=Dispo> <fielduse=edi> <prompt=Eintrag ist in Dispo verwendet> <sort=12>")>
    <DisplayName("Dispo")>
    Public Property UsedForDispo As Boolean
        Get
            Return GetRowValue(Of Boolean)("UsedForDispo", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("UsedForDispo", value)
        End Set
    End Property


    <EntityMemberMetadata(Usage:=Usage.View,
        NoFilter:=True, NoSearch:=True, FieldName:="CreateDate",
        Format:="g")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=False, Name:="Erstellungsdatum", ShortName:="Erstellungsdatum", Prompt:="Erstellungsdatum", Order:=14)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: CreateDate. <caption=Erstellungsdatum> <fielduse=view> <prompt=Erstellungsdatum> <nosearch> <nofilter> <format=g> <sort=14>")>
    <DisplayName("Erstellungsdatum")>
    Public Property CreateDate As Date
        Get
            ' When the column is empty, the getter returns 1900-01-01 as the placeholder creation
            ' date.
            Return GetRowValue(Of Date)("CreateDate", New Date(1900, 01, 01))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("CreateDate", value)
        End Set
    End Property

    <EntityMemberMetadata(Usage:=Usage.View,
        NoFilter:=True, NoSearch:=True, FieldName:="DateEdited",
        Format:="g")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=False, Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=15)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=15>")>
    <DisplayName("Aenderungsdatum")>
    Public ReadOnly Property DateEdited As Date
        Get
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 01, 01))
        End Get
    End Property

    <EntityMemberMetadata(Usage:=Usage.View,
        MaxLength:=25, NoFilter:=True, NoSearch:=True, FieldName:="UserEdited")>
    <Display(AutoGenerateField:=True, AutoGenerateFilter:=False, Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=16)>
    <Editable(False)>
    <Browsable(True)>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=16>")>
    <DisplayName("Erfasser")>
    Public ReadOnly Property UserEdited As String
        Get
            ' When no editor name is stored, the getter returns "sys".
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property

    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As Todo
        Get
            Return Me
        End Get
    End Property


    Public Sub New()
        MyBase.New()
        TodoText = String.Empty
        ' New entries start at the current time rounded to ten minutes and last one
        ' hour.
        ValidFromTime = New Date?(RoundToNearestTime(DateTime.Now))
        ' Both date columns take only the date part of the rounded start. For example, if the
        ' constructor runs at 14:37 the start is 14:40, and ValidFrom and ValidTo are both that
        ' day.
        ValidFrom = New Date?(ValidFromTime.GetValueOrDefault.Date)
        ValidTo = New Date?(ValidFromTime.GetValueOrDefault.Date)
        ' A start in the 23 o'clock hour would pass midnight if one hour were added, while ValidTo
        ' stays on the same date. So the end is capped at 23:59 of that day instead: a start at
        ' 23:20 ends at 23:59, while a start at 14:40 ends at 15:40.
        If (ValidFromTime.GetValueOrDefault.TimeOfDay.Hours = 23) Then
            ValidToTime = New Date?(ValidFromTime.GetValueOrDefault.Date + New TimeSpan(23, 59, 0))
        Else
            ValidToTime = New Date?(ValidFromTime.GetValueOrDefault.AddHours(1))
        End If
        Activ = True
        CreateDate = DateTime.Now
    End Sub

    Public Property FromDate As Date Implements ISchedulableEvent.FromDate
        Get
            ' The result joins the date of ValidFrom with the time of day of ValidFromTime, so any
            ' date stored inside ValidFromTime is ignored. If both are missing, the result is
            ' DateTime.MinValue.
            Return ValidFrom.GetValueOrDefault.Date + ValidFromTime.GetValueOrDefault.TimeOfDay
        End Get
        Set(value As Date)
            ' ValidFromTime is assigned before ValidFrom. Each assignment goes through
            ' OnPropertyChanged, so setting FromDate shifts the end time first and then the end
            ' date.
            ValidFromTime = value
            ValidFrom = value.Date
        End Set
    End Property

    Public Property ToDate As Date Implements ISchedulableEvent.ToDate
        Get
            ' This mirrors FromDate. It combines the date of ValidTo with the time of day of
            ' ValidToTime.
            Return ValidTo.GetValueOrDefault.Date + ValidToTime.GetValueOrDefault.TimeOfDay
        End Get
        Set(value As Date)
            ' The same ordering applies here. ValidToTime is written first, then the date part
            ' into ValidTo.
            ValidToTime = value
            ValidTo = value.Date
        End Set
    End Property

    Public ReadOnly Property DisplayText As String Implements ISchedulableEvent.DisplayText
        Get
            Return Me.ToString
        End Get
    End Property

    Public ReadOnly Property TodoColorPreviewBrush As System.Windows.Media.SolidColorBrush
        Get
            If TodoTypeKey.GetValueOrDefault = Guid.Empty Then
                Return New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Transparent)
            End If
            Return TodoType.TodoColorPreviewBrush
        End Get
    End Property

    Public ReadOnly Property BorderThickness As Double
        Get
            If TodoColorPreviewBrush.Color.Equals(System.Windows.Media.Colors.Transparent) Then
                Return 0.5
            Else
                Return 0.0
            End If
        End Get
    End Property

    ''' <summary>
    ''' These fields hold the start time and start date as they were just before the latest change.
    ''' The PropertyChanging handler fills them, and OnPropertyChanged reads them to work out how
    ''' far the end must move.
    ''' </summary>
    Private _previousValidFromTime As Date
    Private _previousValidFrom As Date

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "ValidFrom", "ValidTo", "ValidFromTime", "ValidToTime"
                ' FromDate and ToDate are computed from the four date columns, so any change to
                ' one of those columns also announces both combined values.
                MyBase.OnPropertyChanged(NameOf(FromDate))
                MyBase.OnPropertyChanged(NameOf(ToDate))

                ' This adjustment runs only while the row has changes. Its assignments to
                ' ValidToTime come back through this method, but for that property they only raise
                ' the combined-date notifications.
                If (propertyName = NameOf(ValidFromTime)) AndAlso HasChanges Then
                    ' An end time of exactly midnight is first replaced with the old start plus
                    ' one hour. For example, with an old start of 09:00 and an end of 00:00, the
                    ' end becomes 10:00, so the next step keeps a one-hour span.
                    If ValidToTime.GetValueOrDefault.TimeOfDay = TimeSpan.Zero Then
                        ValidToTime = _previousValidFromTime.Add(TimeSpan.FromHours(1))
                    End If

                    ' The end becomes the new start plus the old time-of-day span. For example,
                    ' with an old start of 09:00, an end of 10:30 and a new start of 11:00, the
                    ' end is 11:00 + 1:30 = 12:30. The result also takes the date held in the new
                    ' ValidFromTime.
                    ValidToTime = ValidFromTime + (ValidToTime.GetValueOrDefault.TimeOfDay - _previousValidFromTime.TimeOfDay)
                End If

                If (propertyName = NameOf(ValidFrom)) AndAlso HasChanges Then
                    Dim previousDuration As Integer
                    ' The whole-day distance is measured from the old start date to the current
                    ' end date. A missing ValidTo makes the difference Nothing, which becomes 0
                    ' days. Because Days truncates, partial days are dropped.
                    previousDuration = CType(ValidTo - _previousValidFrom, TimeSpan?).GetValueOrDefault.Days
                    ' The same day count is applied to the new start. For example, moving a 3-to-5
                    ' March entry so that it starts on 10 March gives an end of 12 March.
                    ValidTo = ValidFrom.GetValueOrDefault.AddDays(previousDuration)
                End If

            Case NameOf(TodoText)
                MyBase.OnPropertyChanged(NameOf(DisplayText))

            Case NameOf(TodoTypeKey)
                MyBase.OnPropertyChanged(NameOf(TodoColorPreviewBrush))
                MyBase.OnPropertyChanged(NameOf(BorderThickness))

        End Select
        ' The base notification for the changed property itself is raised only after every
        ' dependent property has been announced and every end value shifted.
        MyBase.OnPropertyChanged(propertyName)

    End Sub

    Private Sub Todo_PropertyChanging(sender As Object, e As ComponentModel.PropertyChangingEventArgs) Handles Me.PropertyChanging
        ' The values are captured before the change is applied. This is the only place the
        ' previous-start fields are written, so an edit that bypasses PropertyChanging leaves them
        ' holding earlier values.
        If (e.PropertyName = NameOf(ValidFromTime)) Then _previousValidFromTime = ValidFromTime.GetValueOrDefault
        If (e.PropertyName = NameOf(ValidFrom)) Then _previousValidFrom = ValidFrom.GetValueOrDefault
    End Sub


    Public Overrides Function ToString() As String
        Return TodoText
    End Function

    ''' <summary>
    ''' All three checks always run, so every failing column gets its own error in a single pass.
    ''' The method returns False if any check fails.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim ret As Boolean = True

        ' gültigkeitsdatum
        If ValidFrom.GetValueOrDefault.Date > ValidTo.GetValueOrDefault.Date Then
            ret = False
            SetColumnError(DispositionStrings.MsgDateToMustBeGreaterOrEqualDateFrom, NameOf(ValidTo))
        End If

        ' Uhrzeit
        If ValidFrom.GetValueOrDefault.Date = ValidTo.GetValueOrDefault.Date Then
            ' The times are compared only when both dates fall on the same day. On different days,
            ' the earlier date check alone decides the order.
            If ValidFrom.GetValueOrDefault.Date + ValidFromTime.GetValueOrDefault.TimeOfDay > ValidTo.GetValueOrDefault.Date + ValidToTime.GetValueOrDefault.TimeOfDay Then
                ret = False
                SetColumnError(DispositionStrings.MsgTimeToMustBeGreaterOrEqualTimeFrom, NameOf(ValidToTime))
            End If
        End If

        ' Whitespace-only text is rejected as well as empty text.
        If String.IsNullOrWhiteSpace(TodoText) Then
            ret = False
            SetColumnError("Notiz kann nicht leer sein, bitte geben Sie einen Notiztext ein", NameOf(TodoText))
        End If


        Return ret
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        ' There is no dependent data to delete, so this reports success without doing anything.
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        ' There is no dependent data to save, so this reports success without doing anything.
        Return True
    End Function

    ''' <summary>
    ''' Rounds to the nearest ten minutes and drops seconds. Minutes ending in 5 to 9 round up. For
    ''' example, 12:15 becomes 12:20, 12:04 becomes 12:00 and 12:37 becomes 12:40.
    ''' </summary>
    Private Function RoundToNearestTime(dt As DateTime) As DateTime
        Dim minute As Integer = dt.Minute
        If minute < 5 Then
            minute = 0
        End If
        Dim digit As Integer = minute Mod 10
        Dim intDifferenceToTen As Integer = If(digit < 5, minute \ 10 * 10, (minute \ 10 + 1) * 10)
        ' A minute of 55 or more rounds to 60. That case is carried into the next hour, so 23:57
        ' becomes 00:00 of the following day.
        If intDifferenceToTen = 60 Then
            dt = dt.AddHours(1)
            intDifferenceToTen = 0
        End If
        Return New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, intDifferenceToTen, 0)
    End Function


End Class


<Description("Tabelle: tblTodoTypes. Table for storing types to be defined in the todolist")>
<DisplayName("Notiztypen")>
<GridEditableAttribute(False)>
<EntityClassMetadata(TableName:="tblTodoTypes", DataTableName:="TodoTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class TodoTypes
    Inherits Table(Of TodoType, DispositionManager)

    Friend Sub New(manager As DispositionManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
        ' The filtered constructors pass no list source. The two-argument overload also passes an
        ' empty sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As DispositionManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of TodoType)), sort As String, sourceList As TodoTypes)
        ' These overloads build the collection from the getList delegate, passing sourceList to
        ' the base constructor, with an empty sort where none is given.
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of TodoType)), sourceList As TodoTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property


    Public Function ItemByPk(ByVal key As System.Guid) As TodoType
        ' An empty collection returns Nothing at once. Otherwise a linear scan returns the first
        ' item whose Key equals the argument, or Nothing if none matches.
        If Me.Count <= 0 Then Return Nothing
        Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault
    End Function

End Class
