' Maps one row of the dashboard parameter table onto typed properties and adds derived values
' built from those columns. Font and printer choices are stored as serialized strings.
' Object-valued properties parse those strings on every read and write them back on every set.
' Colours are stored as integer text and turned into WPF brushes for previews. An
' OnPropertyChanged override fans each raw column change out to the properties derived from it, so
' bound views refresh together. Validating rejects a daily display window whose end time comes
' before its start time.
Option Explicit On
Imports System.ComponentModel
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Drawing
Imports Ixtelix.Windows.Tools
Imports System.Drawing.Printing
Imports System.ComponentModel.DataAnnotations
Imports System.Windows.Media

''' <summary>
''' One instance wraps one row; each column property reads and writes through GetRowValue and
''' SetRowValue by field name. Where a default argument is passed, that value is the fallback for an
''' empty column. ConflictOption.OverwriteChanges and FilteringOnServer in the entity metadata
''' govern how the row is saved and filtered.
''' </summary>
<DisplayName("Dashboardparameter")>
<Description("Tabelle: tblDashboardParams. Table for storing the customized parameters from the dashboard at the beginning one per company in the future it could be per defined dashboard if more the on is used")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDashboardParams", DataTableName:="DashboardParams", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DashboardParam
    Inherits DataRowObject(Of DispositionManager)


#Region "Column: Key"
    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key() As [Guid]
        Get
            ' Read-only primary key with no setter here; DashboardParams.ItemByPk looks rows up by
            ' this value.
            Return GetRowValue(Of [Guid])("Key")
        End Get
    End Property
#End Region


#Region "Column: DashboardNumber"
    ''' <summary>
    ''' Feld: DashboardNumber. Always one is for future use <caption=Dashboardnummer> <fielduse=edit> <prompt=Numer des Dashboard falls mehrere verwendet> <nosearch> <nofilter> <sort=2>
    ''' </summary>
    <DisplayName("Dashboardnummer")>
    <Description("Feld: DashboardNumber. Always one is for future use <caption=Dashboardnummer> <fielduse=edit> <prompt=Numer des Dashboard falls mehrere verwendet> <nosearch> <nofilter> <sort=2>")>
    <Display(Name:="Dashboardnummer", Description:="Always one is for future use", ShortName:="Dashboardnummer", Prompt:="Numer des Dashboard falls mehrere verwendet", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DashboardNumber", Usage:=Usage.Edit, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DashboardNumber() As String
        Get
            ' Passes "" as the fallback, so ToString, which returns this value, gets an empty
            ' string for an unset column.
            Return GetRowValue(Of String)("DashboardNumber", "")
        End Get
        Set
            SetRowValue(Of String)("DashboardNumber", Value)
        End Set
    End Property

#End Region

#Region "Column: DashboardFont"
    ''' <summary>
    ''' Feld: DashboardFont. Overall font <caption=Schriftart> <fielduse=editt> <prompt=Allgemein Schriftart> <nosearch> <nofilter> <sort=3>
    ''' </summary>
    <DisplayName("Schriftart")>
    <Description("Feld: DashboardFont. Overall font <caption=Schriftart> <fielduse=editt> <prompt=Allgemein Schriftart> <nosearch> <nofilter> <sort=3>")>
    <Display(Name:="Schriftart", Description:="Overall font", ShortName:="Schriftart", Prompt:="Allgemein Schriftart", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DashboardFont", Usage:=Usage.Edit, MaxLength:=2000, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DashboardFont() As String
        Get
            ' Holds the XML text written by FontInfoConverter.ConvertToXmlString; set it through
            ' DashboardFontSettings so the format stays readable by the getter there.
            Return GetRowValue(Of String)("DashboardFont")
        End Get
        Set
            ' A change here should reach OnPropertyChanged under this column name, which also
            ' refreshes DashboardFontSettings and DashboardFontText.
            SetRowValue(Of String)("DashboardFont", Value)
        End Set
    End Property

#End Region

#Region "Column: ShowBubbles"
    ''' <summary>
    ''' Feld: ShowBubbles. if true showing bublesinfo <caption=Kurzinfo> <fielduse=mand> <prompt=Sprechblasenhilfe> <nosearch> <nofilter> <sort=4>
    ''' </summary>
    <DisplayName("Kurzinfo")>
    <Description("Feld: ShowBubbles. if true showing bublesinfo <caption=Kurzinfo> <fielduse=mand> <prompt=Sprechblasenhilfe> <nosearch> <nofilter> <sort=4>")>
    <Display(Name:="Kurzinfo", Description:="if true showing bublesinfo", ShortName:="Kurzinfo", Prompt:="Sprechblasenhilfe", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ShowBubbles", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property ShowBubbles() As Boolean
        Get
            ' Falls back to False when the column holds no value.
            Return GetRowValue(Of Boolean)("ShowBubbles", False)
        End Get
        Set
            SetRowValue(Of Boolean)("ShowBubbles", Value)
        End Set
    End Property

#End Region

#Region "Column: ShowOnlyWorkingDays"
    ''' <summary>
    ''' Feld: ShowOnlyWorkingDays. if true then show working days only <caption=Nur Arbeitstage anzeigen> <fielduse=mand> <prompt=Nur Arbeitstage anzeigen> <nosearch> <nofilter> <sort=5>
    ''' </summary>
    <DisplayName("Nur Arbeitstage anzeigen")>
    <Description("Feld: ShowOnlyWorkingDays. if true then show working days only <caption=Nur Arbeitstage anzeigen> <fielduse=mand> <prompt=Nur Arbeitstage anzeigen> <nosearch> <nofilter> <sort=5>")>
    <Display(Name:="Nur Arbeitstage anzeigen", Description:="if true then show working days only", ShortName:="Nur Arbeitstage anzeigen", Prompt:="Nur Arbeitstage anzeigen", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ShowOnlyWorkingDays", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property ShowOnlyWorkingDays() As Boolean
        Get
            ' Falls back to False when the column holds no value.
            Return GetRowValue(Of Boolean)("ShowOnlyWorkingDays", False)
        End Get
        Set
            SetRowValue(Of Boolean)("ShowOnlyWorkingDays", Value)
        End Set
    End Property

#End Region

#Region "Column: TodoNotesColor"
    ''' <summary>
    ''' Feld: TodoNotesColor. color for Todo Notes <caption=Notizenfarbe> <fielduse=mand> <prompt=Farbanzeige für Notizen> <nosearch> <nofilter> <sort=6>
    ''' </summary>
    <DisplayName("Notizenfarbe")>
    <Description("Feld: TodoNotesColor. color for Todo Notes <caption=Notizenfarbe> <fielduse=mand> <prompt=Farbanzeige für Notizen> <nosearch> <nofilter> <sort=6>")>
    <Display(Name:="Notizenfarbe", Description:="color for Todo Notes", ShortName:="Notizenfarbe", Prompt:="Farbanzeige für Notizen", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TodoNotesColor", Usage:=Usage.Mandatory, MaxLength:=2000, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property TodoNotesColor() As String
        Get
            Return GetRowValue(Of String)("TodoNotesColor")
        End Get
        Set
            SetRowValue(Of String)("TodoNotesColor", Value)
        End Set
    End Property

#End Region

#Region "Column: DayColor"
    ''' <summary>
    ''' Feld: DayColor. color for workdays <caption=Tagesfarbe> <fielduse=mand> <prompt=Farbanzeige für Arbeitstage> <nosearch> <nofilter> <sort=7>
    ''' </summary>
    <DisplayName("Tagesfarbe")>
    <Description("Feld: DayColor. color for workdays <caption=Tagesfarbe> <fielduse=mand> <prompt=Farbanzeige für Arbeitstage> <nosearch> <nofilter> <sort=7>")>
    <Display(Name:="Tagesfarbe", Description:="color for workdays", ShortName:="Tagesfarbe", Prompt:="Farbanzeige für Arbeitstage", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DayColor", Usage:=Usage.Mandatory, MaxLength:=2000, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property DayColor() As String
        Get
            Return GetRowValue(Of String)("DayColor")
        End Get
        Set
            SetRowValue(Of String)("DayColor", Value)
        End Set
    End Property

#End Region

#Region "Column: WeekendColor"
    ''' <summary>
    ''' Feld: WeekendColor. color for weekends <caption=Wochenendsfarbe> <fielduse=mand> <prompt=Farbanzeige für Wochenendee> <nosearch> <nofilter> <sort=8>
    ''' </summary>
    <DisplayName("Wochenendsfarbe")>
    <Description("Feld: WeekendColor. color for weekends <caption=Wochenendsfarbe> <fielduse=mand> <prompt=Farbanzeige für Wochenendee> <nosearch> <nofilter> <sort=8>")>
    <Display(Name:="Wochenendsfarbe", Description:="color for weekends", ShortName:="Wochenendsfarbe", Prompt:="Farbanzeige für Wochenendee", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeekendColor", Usage:=Usage.Mandatory, MaxLength:=2000, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property WeekendColor() As String
        Get
            Return GetRowValue(Of String)("WeekendColor")
        End Get
        Set
            SetRowValue(Of String)("WeekendColor", Value)
        End Set
    End Property

#End Region

#Region "Column: RefreshRate"
    ''' <summary>
    ''' Feld: RefreshRate. refresrate of dashboard <caption=Aktualisierungsrate> <fielduse=mand> <prompt=Aktualisierungsrate des Dashboard in Sekunden> <nosearch> <nofilter> <sort=9>
    ''' </summary>
    <DisplayName("Aktualisierungsrate")>
    <Description("Feld: RefreshRate. refresrate of dashboard <caption=Aktualisierungsrate> <fielduse=mand> <prompt=Aktualisierungsrate des Dashboard in Sekunden> <nosearch> <nofilter> <sort=9>")>
    <Display(Name:="Aktualisierungsrate", Description:="refresrate of dashboard", ShortName:="Aktualisierungsrate", Prompt:="Aktualisierungsrate des Dashboard in Sekunden", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="RefreshRate", Usage:=Usage.Mandatory, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Required(AllowEmptyStrings:=False)>
    <Browsable(True)>
    Public Property RefreshRate() As Integer
        Get
            ' Falls back to 0 when empty; nothing here enforces a minimum.
            Return GetRowValue(Of Integer)("RefreshRate", 0)
        End Get
        Set
            SetRowValue(Of Integer)("RefreshRate", Value)
        End Set
    End Property

#End Region

#Region "Column: DefPrinter"
    ''' <summary>
    ''' Feld: DefPrinter. defaultprinter <caption=Standarddrucker> <fielduse=edit> <prompt=Standarddrucker für Ausgabe> <nosearch> <nofilter> <sort=10>
    ''' </summary>
    <DisplayName("Standarddrucker")>
    <Description("Feld: DefPrinter. defaultprinter <caption=Standarddrucker> <fielduse=edit> <prompt=Standarddrucker für Ausgabe> <nosearch> <nofilter> <sort=10>")>
    <Display(Name:="Standarddrucker", Description:="defaultprinter", ShortName:="Standarddrucker", Prompt:="Standarddrucker für Ausgabe", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DefPrinter", Usage:=Usage.Edit, MaxLength:=-1, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DefPrinter() As String
        Get
            ' Holds the text written by PrinterSettingsExtensions.SettingToString.
            ' DefPrinterSettings turns it back into a PrinterSettings object.
            Return GetRowValue(Of String)("DefPrinter")
        End Get
        Set
            SetRowValue(Of String)("DefPrinter", Value)
        End Set
    End Property

#End Region

#Region "Column: InitialDailyRangeFrom"
    ''' <summary>
    ''' Feld: InitialDailyRangeFrom. time for starttime in the morning <caption=Startzeit der Anzeige> <fielduse=edit> <prompt=Startzeit der Anzeigekoll^one am Tag> <nosearch> <nofilter> <sort=11>
    ''' </summary>
    <DisplayName("Startzeit der Anzeige")>
    <Description("Feld: InitialDailyRangeFrom. time for starttime in the morning <caption=Startzeit der Anzeige> <fielduse=edit> <prompt=Startzeit der Anzeigekoll^one am Tag> <nosearch> <nofilter> <sort=11>")>
    <Display(Name:="Startzeit der Anzeige", Description:="time for starttime in the morning", ShortName:="Startzeit der Anzeige", Prompt:="Startzeit der Anzeigekoll^one am Tag", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InitialDailyRangeFrom", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property InitialDailyRangeFrom() As Date
        Get
            ' Falls back to 1900-01-01 00:00. Only the time of day matters to Validating, so the
            ' date part is ignored there.
            Return GetRowValue(Of Date)("InitialDailyRangeFrom", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set
            SetRowValue(Of Date)("InitialDailyRangeFrom", Value)
        End Set
    End Property

#End Region

#Region "Column: FinalDailyRangeTo"
    ''' <summary>
    ''' Feld: FinalDailyRangeTo. time for end time in the morning <caption=Endzeit der Anzeige> <fielduse=edit> <prompt=Endzeit der Anzeigekoll^one am Tag> <nosearch> <nofilter> <sort=12>
    ''' </summary>
    <DisplayName("Endzeit der Anzeige")>
    <Description("Feld: FinalDailyRangeTo. time for end time in the morning <caption=Endzeit der Anzeige> <fielduse=edit> <prompt=Endzeit der Anzeigekoll^one am Tag> <nosearch> <nofilter> <sort=12>")>
    <Display(Name:="Endzeit der Anzeige", Description:="time for end time in the morning", ShortName:="Endzeit der Anzeige", Prompt:="Endzeit der Anzeigekoll^one am Tag", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="FinalDailyRangeTo", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property FinalDailyRangeTo() As Date
        Get
            ' Same fallback as InitialDailyRangeFrom; with both unset the times are equal and
            ' validation passes.
            Return GetRowValue(Of Date)("FinalDailyRangeTo", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set
            SetRowValue(Of Date)("FinalDailyRangeTo", Value)
        End Set
    End Property

#End Region

#Region "Column: WeekStartsAt"
    ''' <summary>
    ''' Feld: WeekStartsAt. Day that the week starts at <caption=Woche startet am> <fielduse=edit> <prompt=Woche startet am> <nosearch> <nofilter> <sort=13>
    ''' </summary>
    <DisplayName("Woche startet am")>
    <Description("Feld: WeekStartsAt. Day that the week starts at <caption=Woche startet am> <fielduse=edit> <prompt=Woche startet am> <nosearch> <nofilter> <sort=13>")>
    <Display(Name:="Woche startet am", Description:="Day that the week starts at", ShortName:="Woche startet am", Prompt:="Woche startet am", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeekStartsAt", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property WeekStartsAt() As Integer
        Get
            ' Falls back to 1; this class does not check the range of the value.
            Return GetRowValue(Of Integer)("WeekStartsAt", 1)
        End Get
        Set
            SetRowValue(Of Integer)("WeekStartsAt", Value)
        End Set
    End Property

#End Region

#Region "Column: DailySplittingRange"
    ''' <summary>
    ''' Feld: DailySplittingRange. Spliting number od a daily columns <caption=Tagesaufteilung> <fielduse=edit> <prompt=Aufteilun der Tagesspalten> <nosearch> <nofilter> <sort=14>
    ''' </summary>
    <DisplayName("Tagesaufteilung")>
    <Description("Feld: DailySplittingRange. Spliting number od a daily columns <caption=Tagesaufteilung> <fielduse=edit> <prompt=Aufteilun der Tagesspalten> <nosearch> <nofilter> <sort=14>")>
    <Display(Name:="Tagesaufteilung", Description:="Spliting number od a daily columns", ShortName:="Tagesaufteilung", Prompt:="Aufteilun der Tagesspalten", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DailySplittingRange", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property DailySplittingRange() As Integer
        Get
            ' Falls back to 1 when empty; no range check happens here.
            Return GetRowValue(Of Integer)("DailySplittingRange", 1)
        End Get
        Set
            SetRowValue(Of Integer)("DailySplittingRange", Value)
        End Set
    End Property

#End Region

#Region "Column: WeeklySplittingRange"
    ''' <summary>
    ''' Feld: WeeklySplittingRange. Spliting number od a weekly columns <caption=Wochenaufteilung> <fielduse=edit> <prompt=Aufteilung der Wochenspalten> <nosearch> <nofilter> <sort=15>
    ''' </summary>
    <DisplayName("Wochenaufteilung")>
    <Description("Feld: WeeklySplittingRange. Spliting number od a weekly columns <caption=Wochenaufteilung> <fielduse=edit> <prompt=Aufteilung der Wochenspalten> <nosearch> <nofilter> <sort=15>")>
    <Display(Name:="Wochenaufteilung", Description:="Spliting number od a weekly columns", ShortName:="Wochenaufteilung", Prompt:="Aufteilung der Wochenspalten", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeeklySplittingRange", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property WeeklySplittingRange() As Integer
        Get
            ' Falls back to 1 when empty; no range check happens here.
            Return GetRowValue(Of Integer)("WeeklySplittingRange", 1)
        End Get
        Set
            SetRowValue(Of Integer)("WeeklySplittingRange", Value)
        End Set
    End Property

#End Region

#Region "Column: MonthlySplittingRange"
    ''' <summary>
    ''' Feld: MonthlySplittingRange. Spliting number od a monthly columns <caption=Monatsaufteilung> <fielduse=edit> <prompt=Aufteilun der Wochenkollonne in Monatsansicht> <nosearch> <nofilter> <sort=16>
    ''' </summary>
    <DisplayName("Monatsaufteilung")>
    <Description("Feld: MonthlySplittingRange. Spliting number od a monthly columns <caption=Monatsaufteilung> <fielduse=edit> <prompt=Aufteilun der Wochenkollonne in Monatsansicht> <nosearch> <nofilter> <sort=16>")>
    <Display(Name:="Monatsaufteilung", Description:="Spliting number od a monthly columns", ShortName:="Monatsaufteilung", Prompt:="Aufteilun der Wochenkollonne in Monatsansicht", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="MonthlySplittingRange", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True)>
    <Editable(True)>
    <Browsable(True)>
    Public Property MonthlySplittingRange() As Integer
        Get
            ' Falls back to 1 when empty; no range check happens here.
            Return GetRowValue(Of Integer)("MonthlySplittingRange", 1)
        End Get
        Set
            SetRowValue(Of Integer)("MonthlySplittingRange", Value)
        End Set
    End Property

#End Region

#Region "Column: DateEdited"
    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=18>
    ''' </summary>
    <DisplayName("Aenderungsdatum")>
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=18>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' Read-only here with no setter; the value only comes from the stored row. The
            ' metadata format "g" controls how it is displayed.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

#End Region

#Region "Column: UserEdited"
    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=19>
    ''' </summary>
    <DisplayName("Erfasser")>
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=19>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(False)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' Falls back to "sys" when the column is empty; read-only here.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region

#Region "Property DashboardFontSettings"
    ''' <summary>
    ''' Builds a new FontInfo on every call, so a caller that changes the returned object does not
    ''' change the default seen by later calls.
    ''' </summary>
    Public Shared ReadOnly Property DefaultFontInfo As FontInfo
        Get
            Return New FontInfo(New System.Windows.Media.FontFamily("Segoe UI"), 10)
        End Get
    End Property

    ''' <summary>
    ''' The object view of DashboardFont. It is parsed again on every read, so each read returns a
    ''' fresh FontInfo.
    ''' </summary>
    Public Property DashboardFontSettings As FontInfo
        Get
            ' An empty column means no font is chosen, so Nothing is returned rather than the
            ' default.
            If String.IsNullOrEmpty(DashboardFont) Then Return Nothing
            Dim font As FontInfo = DefaultFontInfo
            ' If the stored XML cannot be parsed, the exception is swallowed and the Segoe UI 10
            ' default from DefaultFontInfo is returned.
            Try
                font = FontInfoConverter.GetFontInfoFromXmlString(DashboardFont)
            Catch ex As Exception
            End Try
            Return font
        End Get
        Set(value As FontInfo)
            ' Clearing to Nothing empties the column, which makes the getter return Nothing again.
            If value Is Nothing Then
                DashboardFont = Nothing
            Else
                DashboardFont = FontInfoConverter.ConvertToXmlString(value)
            End If
            ' Raising this name also raises DashboardFontText through the override below.
            OnPropertyChanged("DashboardFontSettings")
        End Set
    End Property

    Public ReadOnly Property DashboardFontText As String
        Get
            ' Each access to DashboardFontSettings parses the XML again, so this getter parses it
            ' up to four times.
            If DashboardFontSettings Is Nothing Then Return Nothing
            ' Size is rounded to a whole number with Math.Round's default banker's rounding, so
            ' 10.6 shows as 11 and 10.5 shows as 10.
            Return String.Format("{0} - Style: {1} - Size: {2}", DashboardFontSettings.Family.Source, DashboardFontSettings.Style, Math.Round(DashboardFontSettings.Size, 0))
        End Get
    End Property

    ''' <summary>
    ''' The object view of DefPrinter, rebuilt from the stored string on every read.
    ''' </summary>
    Public Property DefPrinterSettings As PrinterSettings
        Get
            Dim ret As PrinterSettings

            ' Only Nothing short-circuits here. An empty string still goes to SettingFromString.
            If DefPrinter Is Nothing Then
                Return Nothing
            End If
            Try
                ret = PrinterSettingsExtensions.SettingFromString(DefPrinter)
            Catch ex As Exception
                ret = New PrinterSettings()
            End Try
            Return ret

        End Get
        Set(value As PrinterSettings)
            If value Is Nothing Then
                DefPrinter = Nothing
            Else
                ' The column is cleared before SettingToString runs. If that call throws,
                ' DefPrinter stays Nothing instead of keeping the old printer.
                DefPrinter = Nothing
                Dim p As String = PrinterSettingsExtensions.SettingToString(value)
                DefPrinter = p
            End If
            ' Raising this name also raises DefPrinterName through the override.
            OnPropertyChanged("DefPrinterSettings")
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when no printer string is stored; otherwise it parses DefPrinter twice, once
    ''' for the check and once for the name.
    ''' </summary>
    Public ReadOnly Property DefPrinterName As String
        Get
            If DefPrinterSettings Is Nothing Then Return Nothing
            Return DefPrinterSettings.PrinterName
        End Get
    End Property

    ''' <summary>
    ''' Maps a stored column, or an object-valued property, to the derived properties that depend on
    ''' it. Those dependents are raised before the name itself. The cascade calls MyBase directly,
    ''' so it does not recurse through this Select. That is why a DashboardFont change lists both
    ''' DashboardFontSettings and DashboardFontText itself instead of relying on a chain.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(TodoNotesColor)
                MyBase.OnPropertyChanged(NameOf(TodoNotesColorPreviewBrush))

            Case NameOf(DayColor)
                MyBase.OnPropertyChanged(NameOf(DayColorPreviewBrush))

            Case NameOf(WeekendColor)
                MyBase.OnPropertyChanged(NameOf(WeekendColorPreviewBrush))

            Case NameOf(DashboardFont)
                MyBase.OnPropertyChanged(NameOf(DashboardFontSettings))
                MyBase.OnPropertyChanged(NameOf(DashboardFontText))

            Case NameOf(DashboardFontSettings)
                MyBase.OnPropertyChanged(NameOf(DashboardFontText))

            Case NameOf(DefPrinter)
                MyBase.OnPropertyChanged(NameOf(DefPrinterSettings))
                MyBase.OnPropertyChanged(NameOf(DefPrinterName))

            Case NameOf(DefPrinterSettings)
                MyBase.OnPropertyChanged(NameOf(DefPrinterName))
        End Select
        ' Every name, mapped or not, is still passed on to the base class once.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

#End Region

#Region "Property ForegroundColor and preview"

    ''' <summary>
    ''' Returns Nothing for a blank colour. Text that is not an integer makes CInt throw, and
    ''' nothing here catches it.
    ''' </summary>
    Public ReadOnly Property TodoNotesColorPreviewBrush As SolidColorBrush
        Get
            If Not String.IsNullOrWhiteSpace(TodoNotesColor) Then
                ' System.Drawing.Color unpacks the 32-bit value into alpha, red, green and blue
                ' bytes. Those bytes are then copied into a WPF colour, because SolidColorBrush
                ' needs the System.Windows.Media type.
                Dim c = System.Drawing.Color.FromArgb(CInt(TodoNotesColor))
                Return New SolidColorBrush(System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B))
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property DayColorPreviewBrush As SolidColorBrush
        Get
            If Not String.IsNullOrWhiteSpace(DayColor) Then
                Dim c = System.Drawing.Color.FromArgb(CInt(DayColor))
                Return New SolidColorBrush(System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B))
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property WeekendColorPreviewBrush As SolidColorBrush
        Get
            If Not String.IsNullOrWhiteSpace(WeekendColor) Then
                Dim c = System.Drawing.Color.FromArgb(CInt(WeekendColor))
                Return New SolidColorBrush(System.Windows.Media.Color.FromArgb(c.A, c.R, c.G, c.B))
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region

#Region "Standard Properties"
    ''' <summary>
    ''' Shows the row by its DashboardNumber, which is "" when unset.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DashboardNumber
    End Function

    ''' <summary>
    ''' Only the time parts are compared, so the stored dates never affect the result. For example,
    ''' 08:00 to 07:30 fails, while 08:00 to 08:00 passes.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim ret As Boolean = True
        If Me.InitialDailyRangeFrom.TimeOfDay > Me.FinalDailyRangeTo.TimeOfDay Then
            ret = False
            ' The error is attached to FinalDailyRangeTo, so a bound editor marks the end-time
            ' field rather than the start.
            SetColumnError("The Final Time shown in a Day must greater than or equal to the Initial Time shown.", NameOf(FinalDailyRangeTo))
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Reports success without touching any other records; this row has no dependent data to
    ''' remove.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reports success without saving anything besides the row itself.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Kept only for compatibility; it returns the same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            Return Manager
        End Get
    End Property


    ''' <summary>
    ''' Exposes the instance itself as a browsable property, so a property path can reach the whole
    ''' row object.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As DashboardParam
        Get
            Return Me
        End Get
    End Property

#End Region

End Class
