' Represents one system parameter: its definition (module, sort order, display text, value type,
' default value and dialog flags) plus an effective value taken from child rows. Reading Value
' picks the child row whose company and year match this parameter's two scope flags against the
' manager's current company and year. If no such row exists, it falls back to DefaultValue, and
' writing creates or updates that row. Every value is stored as a string and converted by
' ValueType through the paired ConvertValue overloads, which also encrypt and decrypt password
' text. Typed views for fonts, printers, colors and paths sit on Value and DefValue, and
' OnPropertyChanged keeps the flags, the DialogType enum, the cached child row and dependent
' notifications in step.
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools
Imports System.Drawing.Printing
Imports System.Text
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Globalization
Imports Api.Common
Imports Ixtelix.Core
Imports System.Windows.Media

''' <summary> Tabelle: tblSystemParameters. Table for system parameters
'''over the whole system parameters can be either per Mandant or per
'''bussiness year oir over the full db
'''The only ediatble part will b the value which can be changed 
'''Each record is a parameter  
'''The records are also grouped into modules an submodules Each module has a range of 1000 entries
'''splitted into submodules
'''The code of the modules are as follow 
'''0001 Systemweite Parameter
'''1001	Basismodul	
'''2001	Dispomodul
'''2501	Reinigungsmodul
'''2750	Reinigungs Mobile
'''3001	Balance
'''3501	Dyn. Preise
'''4001	Mietmodul
'''4501	Barkasse
'''5001	Tourenplanung
'''5501	Telematik
'''6000	AS Server
'''6501	Stat. Wägen
'''7000	Fhz. Management
'''7501	Fakturierung
'''8001	tbd2
'''8501	tbd3
'''9001	tbd4 
'''für Basismodul
'''1002	Basismodul Adressen
'''1003	Basismodul Behälter
'''1004	Basismodul Artikel
'''1005	Basismodul Preise
'''1006	Basismodul Mitarbeiter
'''1007	Basismodul Fahrzeuge 
'''
'''for Module Balance
'''3001	Balance Systemweit
'''3002	Balance Basis
'''3003	Balance Targo
'''3004	Balance Kolly
'''3005	Balance Adressen
'''3006	Balance Fakturierung
'''3007	Balance Debitorenexport	
'''3008	Balance Fakturaexport
'''3009	Balance Datensicherung
'''3010	Balance Reportparameter
'''3011	Balance Textcodes
'''3012	Balance Import/Export Definitionen</summary>
<DisplayName("Parameterübersicht")> _
<Description("Tabelle: tblSystemParameters. Table for system parameters over the whole system parameters can be either per Mandant or per bussiness year oir over the full db The only ediatble part will b the value which can be changed Each record is a parameter   The records are also grouped into modules an submodules Each module has a range of 1000 entries splitted into submodules The code of the modules are as follow  0001 Systemweite Parameter 1001" & vbTab & "Basismodul" & vbTab & " 2001" & vbTab & "Dispomodul 2501" & vbTab & "Reinigungsmodul 2750" & vbTab & "Reinigungs Mobile 3001" & vbTab & "Balance 3501" & vbTab & "Dyn. Preise 4001" & vbTab & "Mietmodul 4501" & vbTab & "Barkasse 5001" & vbTab & "Tourenplanung 5501" & vbTab & "Telematik 6000" & vbTab & "AS Server 6501" & vbTab & "Stat. Wägen 7000" & vbTab & "Fhz. Management 7501" & vbTab & "Fakturierung 8001" & vbTab & "tbd2 8501" & vbTab & "tbd3 9001" & vbTab & "tbd4  für Basismodul 1002" & vbTab & "Basismodul Adressen 1003" & vbTab & "Basismodul Behälter 1004" & vbTab & "Basismodul Artikel 1005" & vbTab & "Basismodul Preise 1006" & vbTab & "Basismodul Mitarbeiter 1007" & vbTab & "Basismodul Fahrzeuge  for Module Balance 3001 Balance Systemweit 3002 Balance Basis 3003 Balance Targo 3004 Balance Kolly 3005 Balance Adressen 3006 Balance Fakturierung 3007 Balance Debitorenexport" & vbTab & " 3008 Balance Fakturaexport 3009 Balance Datensicherung 3010 Balance Reportparameter 3011 Balance Textcodes 3012 Balance Import/Export Definitionen")> _
<GridEditable(True)> _
<EntityClassMetadata(TableName:="tblSystemParameters", DataTableName:="SystemParameters", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ModuleNbr, SortNbr, GroupingNbr")> _
Public Class SystemParameter
  Inherits DataRowObject(Of AppSettingsManager)
  '================================================================================================
  Private _oldSortNbr As Integer
  ''' <summary>
  ''' Cached enum view of the six dialog flags, filled lazily by the DialogType getter through
  ''' ConvertToEnum and refreshed whenever a flag changes. _oldSortNbr and OldModuleNbr hold the
  ''' number before a change, captured in OnPropertyChanging.
  ''' </summary>
  Private _dialogType As DialogType
  '
  Public OldModuleNbr As Integer
  '
  Private isDialogTypeInit As Boolean
  '
#Region " Parent-Child "
  ''' <summary>
  ''' Child rows holding stored values per company and business year. The collection is created on
  ''' first access with this row as parent and kept in the relation store, so later reads reuse the
  ''' same instance.
  ''' </summary>
  <DisplayName("Geänderte Parameterwerte")> _
  <Browsable(False)> _
  Public ReadOnly Property SystemParameterDatas() As SystemParameterDatas
    Get
      If GetRelObject(Of SystemParameterDatas)("SystemParameterDatas") Is Nothing Then
        SetRelObject("SystemParameterDatas", New SystemParameterDatas(Manager, Me))
      End If
      Return GetRelObject(Of SystemParameterDatas)("SystemParameterDatas")
    End Get
  End Property

#End Region ' Parent-Child

#Region " Property Procedures "

  ''' <summary>
  ''' Primary key. SetValue copies it into each new child row as ParamKey, and GroupName uses its
  ''' text to give an ungrouped parameter a group of its own.
  ''' </summary>
  <DisplayName("Key")> _
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
  <Editable(True)> _
  <Browsable(False)> _
  Public ReadOnly Property Key() As Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Foreign key to the module table. Validating rejects zero, and OnPropertyChanging captures the
  ''' previous number before a change.
  ''' </summary>
  <DisplayName("Modulnummer")> _
  <Description("Feld: ModuleNbr. Number of the Module in GALLANIX (see Table description) <caption=Modulnummer> <fielduse=hidden> <prompt=Nummer des Modul> <sort=2>")> _
  <Display(Name:="Modulnummer", Description:="Number of the Module in GALLANIX (see Table description)", ShortName:="Modulnummer", Prompt:="Nummer des Modul", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="ModuleNbr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblSystemModules", PkFieldName:="ModuleNbr")> _
  <Editable(False)> _
  <Browsable(False)> _
  Public Property ModuleNbr() As Integer
    Get
      ' A null column reads as zero, which Validating then flags.
      Return GetRowValue(Of Integer)("ModuleNbr", 0)
    End Get
    Set(ByVal value As Integer)
      SetRowValue(Of Integer)("ModuleNbr", value, "Module")
    End Set
  End Property

  ''' <summary>
  ''' Resolves the module by ModuleNbr from the manager's module list and caches it in the relation
  ''' store. Without a manager it returns Nothing and caches nothing. A lookup that finds no match
  ''' stores Nothing, so the next read searches again.
  ''' </summary>
  <DisplayName("Modulnummer")> _
  <Description("Feld: ModuleNbr. Number of the Module in GALLANIX (see Table description) <caption=Modulnummer> <fielduse=hidden> <prompt=Nummer des Modul> <sort=2>")> _
  <Display(Name:="Modulnummer", Description:="Number of the Module in GALLANIX (see Table description)", ShortName:="Modulnummer", Prompt:="Nummer des Modul", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="ModuleNbr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblSystemModules", PkFieldName:="ModuleNbr")> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property [Module]() As SystemModule
    Get
      If GetRelObject(Of SystemModule)("Module") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("Module", Manager.SystemModules.FindItem("ModuleNbr", ModuleNbr))
      End If
      Return GetRelObject(Of SystemModule)("Module")
    End Get
  End Property
  '

  <DisplayName("Sortierreihenfolge")> _
  <Description("Feld: SortNbr. Sortnumber in Screen <caption=Sortierreihenfolge> <fielduse=view> <prompt=Sortiernummer in Grid> <sort=3>")> _
  <Display(Name:="Sortierreihenfolge", Description:="Sortnumber in Screen", ShortName:="Sortierreihenfolge", Prompt:="Sortiernummer in Grid", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="SortNbr", Usage:=Usage.View)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public Property SortNbr() As Integer
    Get
      ' Validating requires at least 1. A change calls RefreshSortNbrs with the new number and the
      ' old one captured in OnPropertyChanging.
      Return GetRowValue(Of Integer)("SortNbr", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("SortNbr", Value)
    End Set
  End Property
  '
  <DisplayName("Anzeigetext")> _
  <Description("Feld: DisplayText. Text to display in the screen <caption=Anzeigetext> <fielduse=view> <prompt=Angezeigter Tex> <sort=4>")> _
  <Display(Name:="Anzeigetext", Description:="Text to display in the screen", ShortName:="Anzeigetext", Prompt:="Angezeigter Tex", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="DisplayText", Usage:=Usage.View, MaxLength:=150)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public Property DisplayText() As String
    Get
      ' A null column reads as an empty string, so ToString and GetInfoText never append a null.
      Return GetRowValue(Of String)("DisplayText", "")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DisplayText", Value)
    End Set
  End Property
  '
  <DisplayName("Bemerkungen")> _
  <Description("Feld: Desc. internal comment to the parameter <caption=Bemerkungen> <fielduse=view> <prompt=Erläuterungen> <sort=5>")> _
  <Display(Name:="Bemerkungen", Description:="internal comment to the parameter", ShortName:="Bemerkungen", Prompt:="Erläuterungen", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.View, MaxLength:=1000)> _
  <Editable(False)> _
  <Browsable(True)> _
  Public Property [Desc]() As String
    Get
      ' Unlike DisplayText, no fallback is passed here. ToolTip only uses it when it is not blank.
      Return GetRowValue(Of String)("Desc")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("Desc", Value)
    End Set
  End Property
  '
  <DisplayName("Mandant")> _
  <Description("Feld: CompNbr. if false its DB-wide <caption=Mandant> <fielduse=hidden> <prompt=Mandant> <sort=6>")> _
  <Display(Name:="Mandant", Description:="if false its DB-wide", ShortName:="Mandant", Prompt:="Mandant", Order:=6, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="CompNbr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property CompNbr() As Boolean
    Get
      ' This is a scope flag, not a company number. When True, the stored value is per company and
      ' is matched against Manager.CompanyNr in CurrentSysParamData; when False, it is stored with
      ' company 0. Changing it drops the cached child row.
      Return GetRowValue(Of Boolean)("CompNbr", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("CompNbr", Value)
    End Set
  End Property
  '
  <DisplayName("Geschäftsjahr")> _
  <Description("Feld: BusinessYearNbr. Its false its company wide <caption=Geschäftsjahr> <fielduse=hidden> <prompt=Mandant> <sort=7>")> _
  <Display(Name:="Geschäftsjahr", Description:="Its false its company wide", ShortName:="Geschäftsjahr", Prompt:="Mandant", Order:=7, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="BusinessYearNbr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property BusinessYearNbr() As Boolean
    Get
      ' Scope flag for the business year: when True it is matched against Manager.FinYearNr, when
      ' False against 0. Combined with CompNbr it gives the four scopes listed in ToolTip.
      Return GetRowValue(Of Boolean)("BusinessYearNbr", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("BusinessYearNbr", Value)
    End Set
  End Property
  '
  <DisplayName("Feldtyp")> _
  <Description("Feld: ValueType. Type of the value to be store; 1=Integer, 2=real,3=Date,4=Datetime,5=bit, 6=varchar <caption=Feldtyp> <fielduse=hidden> <prompt=Datentyp des Feldes> <sort=8>")> _
  <Display(Name:="Feldtyp", Description:="Type of the value to be store; 1=Integer, 2=real,3=Date,4=Datetime,5=bit, 6=varchar", ShortName:="Feldtyp", Prompt:="Datentyp des Feldes", Order:=8, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="ValueType", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property ValueType() As Integer
    Get
      ' Selects the conversion branch in both ConvertValue overloads, and a null column falls back
      ' to ValueTypes.Text. Leaving Text clears IsPassword, and Validating rejects zero.
      Return GetRowValue(Of Integer)("ValueType", ValueTypes.Text)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("ValueType", Value)
    End Set
  End Property
  '
  <DisplayName("Standarwert")> _
  <Description("Feld: DefaultValue. Proposed default value <caption=Standarwert> <fielduse=hidden> <prompt=Vorgeschlagener Standardwert> <sort=9>")> _
  <Display(Name:="Standarwert", Description:="Proposed default value", ShortName:="Standarwert", Prompt:="Vorgeschlagener Standardwert", Order:=9, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DefaultValue", Usage:=Usage.Hidden, MaxLength:=-1, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property DefaultValue() As String
    Get
      ' Stored string form of the fallback used when no matching child row exists. For password
      ' text it holds the encrypted form; DefValue is its typed view.
      Return GetRowValue(Of String)("DefaultValue")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("DefaultValue", Value)
    End Set
  End Property
  '
  <DisplayName("Guppierung")> _
  <Description("Feld: GroupingNbr. A number for all field in a group then only one value should be active <caption=Guppierung> <fielduse=hidden> <prompt=Gruppirungsmerkmal> <sort=10>")> _
  <Display(Name:="Guppierung", Description:="A number for all field in a group then only one value should be active", ShortName:="Guppierung", Prompt:="Gruppirungsmerkmal", Order:=10, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="GroupingNbr", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property GroupingNbr() As Integer
    Get
      ' Zero means ungrouped. A non-zero number is accepted only for Bool parameters and makes
      ' GroupName shared by all parameters with the same module and number. Changing it calls
      ' NewCountForSortNbr for the module.
      Return GetRowValue(Of Integer)("GroupingNbr", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("GroupingNbr", Value)
    End Set
  End Property
  '
  <DisplayName("Interner Code")> _
  <Description("Feld: InternalCode. Code to be used in the programms <caption=Interner Code> <fielduse=hidden> <prompt=Intern verwendeter Wert> <sort=11>")> _
  <Display(Name:="Interner Code", Description:="Code to be used in the programms", ShortName:="Interner Code", Prompt:="Intern verwendeter Wert", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="InternalCode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsUnique:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property InternalCode() As Integer
    Get
      ' Must be unique among the manager's parameters, which Validating checks. It is shown in
      ' ToolTip and, on request, by GetInfoText.
      Return GetRowValue(Of Integer)("InternalCode", 0)
    End Get
    Set(ByVal Value As Integer)
      SetRowValue(Of Integer)("InternalCode", Value)
    End Set
  End Property
  '
  <DisplayName("Funktionsname")> _
  <Description("Feld: InternalFuncName. Function name where used in code. Muss eindeutig sein! <caption=Funktionsname> <fielduse=hidden> <prompt=Funktionsname im Code> <sort=12>")> _
  <Display(Name:="Funktionsname", Description:="Function name where used in code. Muss eindeutig sein!", ShortName:="Funktionsname", Prompt:="Funktionsname im Code", Order:=12, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="InternalFuncName", Usage:=Usage.Hidden, MaxLength:=50, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property InternalFuncName() As String
    Get
      ' Uniqueness is only checked when the name is not blank, so several parameters may leave it
      ' empty.
      Return GetRowValue(Of String)("InternalFuncName")
    End Get
    Set(ByVal Value As String)
      SetRowValue(Of String)("InternalFuncName", Value)
    End Set
  End Property
  '
  <DisplayName("Ordnerdialog")> _
  <Description("Feld: PathDialog. true if a dialog button for path should be displayed <caption=Ordnerdialog> <fielduse=hidden> <prompt=Ordner suchen Dialog anzeige falls true> <sort=13>")> _
  <Display(Name:="Ordnerdialog", Description:="true if a dialog button for path should be displayed", ShortName:="Ordnerdialog", Prompt:="Ordner suchen Dialog anzeige falls true", Order:=13, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="PathDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property PathDialog() As Boolean
    Get
      ' One of six dialog flags kept in step with DialogType. Together with FileDialog it enables
      ' the expansion done by Path and DefPath.
      Return GetRowValue(Of Boolean)("PathDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("PathDialog", Value)
    End Set
  End Property
  '
  <DisplayName("Dateidialog")> _
  <Description("Feld: FileDialog. true if a dialog button for path should be displayed <caption=Dateidialog> <fielduse=hidden> <prompt=Datei suchen Dialog anzeige falls true> <sort=14>")> _
  <Display(Name:="Dateidialog", Description:="true if a dialog button for path should be displayed", ShortName:="Dateidialog", Prompt:="Datei suchen Dialog anzeige falls true", Order:=14, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="FileDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property FileDialog() As Boolean
    Get
      ' Either this flag or PathDialog makes Path and DefPath return the expanded value instead of
      ' an empty string.
      Return GetRowValue(Of Boolean)("FileDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("FileDialog", Value)
    End Set
  End Property
  '
  <DisplayName("Druckerdialog")> _
  <Description("Feld: PrinterDialog. true if a dialog button for printer should be displayed <caption=Druckerdialog> <fielduse=hidden> <prompt=Druckerdialoganzeige falls true> <sort=15>")> _
  <Display(Name:="Druckerdialog", Description:="true if a dialog button for printer should be displayed", ShortName:="Druckerdialog", Prompt:="Druckerdialoganzeige falls true", Order:=15, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="PrinterDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property PrinterDialog() As Boolean
    Get
      ' Enables PrinterSettings, DefPrinterSettings and the printer names. While it is False those
      ' read Nothing and their setters clear the value.
      Return GetRowValue(Of Boolean)("PrinterDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("PrinterDialog", Value)
    End Set
  End Property
  '
  <DisplayName("Farbdialog")> _
  <Description("Feld: ColorDialog. true if a dialog button for color should be displayed <caption=Farbdialog> <fielduse=hidden> <prompt=Farbdialoganzeigt falls true> <sort=16>")> _
  <Display(Name:="Farbdialog", Description:="true if a dialog button for color should be displayed", ShortName:="Farbdialog", Prompt:="Farbdialoganzeigt falls true", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="ColorDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property ColorDialog() As Boolean
    Get
      ' Enables the preview brushes, which read Value and DefValue as packed ARGB integers.
      Return GetRowValue(Of Boolean)("ColorDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("ColorDialog", Value)
    End Set
  End Property
  '
  <DisplayName("Datumsdialog")> _
  <Description("Feld: DateDialog. true if a dialog button for color should be displayed <caption=Datumsdialog> <fielduse=hidden> <prompt=Datumsdialoganzeigt falls true> <sort=17>")> _
  <Display(Name:="Datumsdialog", Description:="true if a dialog button for color should be displayed", ShortName:="Datumsdialog", Prompt:="Datumsdialoganzeigt falls true", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DateDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property DateDialog() As Boolean
    Get
      Return GetRowValue(Of Boolean)("DateDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("DateDialog", Value)
    End Set
  End Property
  '
  <DisplayName("Schriftart")> _
  <Description("Feld: FontDialog. true if a dialog button for font should be displayed <caption=Schriftart> <fielduse=hidden> <prompt=Schriftartenanzeige falls true> <sort=18>")> _
  <Display(Name:="Schriftart", Description:="true if a dialog button for font should be displayed", ShortName:="Schriftart", Prompt:="Schriftartenanzeige falls true", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="FontDialog", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property FontDialog() As Boolean
    Get
      ' Enables FontSettings and DefFontSettings, which keep the font as an XML string inside
      ' Value and DefValue.
      Return GetRowValue(Of Boolean)("FontDialog", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("FontDialog", Value)
    End Set
  End Property
  '
  <DisplayName("nicht veränderbar")> _
  <Description("Feld: ViewOnly. true if a dialog button for color should be displayed <caption=nicht veränderbar> <fielduse=hidden> <prompt=Nicht veränderbar wenn true> <sort=19>")> _
  <Display(Name:="nicht veränderbar", Description:="true if a dialog button for color should be displayed", ShortName:="nicht veränderbar", Prompt:="Nicht veränderbar wenn true", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="ViewOnly", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property ViewOnly() As Boolean
    Get
      Return GetRowValue(Of Boolean)("ViewOnly", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("ViewOnly", Value)
    End Set
  End Property
  '
  <DisplayName("Verwendungsstatus")> _
  <Description("Feld: IsUsed. True if this parameter is already implemented <caption=Verwendungsstatus> <fielduse=hidden> <prompt=Status der Verwendung> <sort=20>")> _
  <Display(Name:="Verwendungsstatus", Description:="True if this parameter is already implemented", ShortName:="Verwendungsstatus", Prompt:="Status der Verwendung", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="IsUsed", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property IsUsed() As Boolean
    Get
      Return GetRowValue(Of Boolean)("IsUsed", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("IsUsed", Value)
    End Set
  End Property
  '
  <DisplayName("Password")> _
  <Description("Feld: IsPassword. True if this parameter is password <caption=Password> <fielduse=hidden> <prompt=Password> <sort=21>")> _
  <Display(Name:="Password", Description:="True if this parameter is password", ShortName:="Password", Prompt:="Password", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="IsPassword", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public Property IsPassword() As Boolean
    Get
      ' Only takes effect for ValueTypes.Text. Switching it re-encrypts or decrypts the stored
      ' default and current value in OnPropertyChanged, and while it is set the Text branches of
      ' ConvertValue apply the cipher.
      Return GetRowValue(Of Boolean)("IsPassword", False)
    End Get
    Set(ByVal Value As Boolean)
      SetRowValue(Of Boolean)("IsPassword", Value)
    End Set
  End Property
  '
  <DisplayName("Aenderungsdatum")> _
  <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=hidden> <prompt=Aenderungsdatum> <sort=22>")> _
  <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property DateEdited() As Date
    Get
      ' A null column reads as a fixed early fallback date rather than failing.
      Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
    End Get
  End Property
  '
  <DisplayName("Erfasser")> _
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=hidden> <prompt=Erfasser> <sort=23>")> _
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
  <Editable(True)> _
  <Browsable(True)> _
  Public ReadOnly Property UserEdited() As String
    Get
      ' A null column reads as the fixed name sys.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

#End Region ' Property Procedures
#Region " Helper"


#End Region ' Helper
#Region " Obsolete Reference"
#Disable Warning BC40000 ' 'AppSettingsManager' ist veraltet: 'Bitte verwenden Sie ab sofort das Property "Manager"!
'Please use the "Manager" property from now on!'.
  ''' <summary>Please use the "Manager" property from now on!
  '''<para>Bitte verwenden Sie ab sofort das Property "Manager"!</para></summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)> _
  <Browsable(False)> _
  <[ReadOnly](True)> _
  Public ReadOnly Property AppSettingsManager() As AppSettingsManager
    Get
      ' Returns the same instance as Manager, so both names refer to one manager.
      Return Manager
    End Get
  End Property
#End Region ' Obsolete Reference
#Region " Misc "

  '
  ''' <summary>
  ''' Liefert nur sich selbst
  ''' </summary>
  ''' <remarks></remarks>
  <Browsable(True), [ReadOnly](True)> _
  Public ReadOnly Property Myself() As SystemParameter
    Get
      ' Returns the row itself, giving a binding a property that yields the whole object.
      Return Me
    End Get
  End Property

  Public Shared ReadOnly Property DefaultFontInfo() As FontInfo
    Get
      ' Builds a new instance on every read, with a fixed family at size 10. FontSettings and
      ' DefFontSettings fall back to it when stored font XML cannot be parsed.
      Return New FontInfo(New System.Windows.Media.FontFamily("Segoe UI"), 10.0)
    End Get
  End Property
  'aktuelle Value je nach Company und Jahresscope und falls nicht gefunden, dann Standardwert
  Public Property Value() As Object
    Get
      ' Resolved through GetValue: the child row for the current scope if one exists, otherwise
      ' DefaultValue, converted by ValueType.
      Return GetValue()
    End Get
    Set(ByVal Value As Object)
      ' Compares against the resolved value, so assigning what is already in effect does nothing.
      ' In particular, writing the default while no child row exists does not create one. Only a
      ' real change raises the changing and changed events around SetValue.
      If Not Equals(GetValue, Value) Then
        OnPropertyChanging("Value")
        SetValue(Value)
        OnPropertyChanged("Value")
      End If
    End Set
  End Property

  Public Property DefValue() As Object
    Get
      ' Typed view of DefaultValue through the String overload of ConvertValue, so password text
      ' comes back decrypted.
      Return ConvertValue(DefaultValue)
    End Get
    Set(ByVal Value As Object)
      ' The Object overload of ConvertValue turns the new value back into the stored string. For
      ' an Int parameter, 42 becomes the text 42, and unparsable input becomes an empty string.
      If Not Equals(ConvertValue(DefaultValue), Value) Then
        OnPropertyChanging("DefValue")
        DefaultValue = ConvertValue(Value)
        OnPropertyChanged("DefValue")
      End If
    End Set
  End Property

  Public ReadOnly Property Path() As String
    Get
      ' Environment variables are expanded on read only, so the stored value keeps its
      ' placeholders; a stored %TEMP%\logs returns the full temp folder followed by \logs.
      ' Parameters without a path or file flag read as an empty string.
      If Not Value Is Nothing AndAlso (FileDialog OrElse PathDialog) Then Return Environment.ExpandEnvironmentVariables(Value.ToString)
      Return ""
    End Get
  End Property

  Public ReadOnly Property DefPath() As String
    Get
      ' Applies the same expansion and flag check to the default value.
      If Not DefValue Is Nothing AndAlso (FileDialog OrElse PathDialog) Then Return Environment.ExpandEnvironmentVariables(DefValue.ToString)
      Return ""
    End Get
  End Property

  Public Property FontSettings() As FontInfo
    Get
      ' Has three outcomes. It returns Nothing when the font flag is off or no value exists, the
      ' parsed font when the stored XML is readable, and DefaultFontInfo when parsing throws.
      If FontDialog Then
        If Value Is Nothing Then
          Return Nothing
        Else
          Dim ret As FontInfo = DefaultFontInfo
          Try
            ret = FontInfoConverter.GetFontInfoFromXmlString(Value.ToString)
          Catch ex As Exception
          End Try
          Return ret
        End If
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As FontInfo)
      If FontDialog Then
        ' The font is serialised to XML and written through Value, so it lands in the child row
        ' for the current scope. Raising FontSettings here also raises FontText via
        ' OnPropertyChanged. With the flag off, any stored value is cleared instead.
        If Value Is Nothing Then Me.Value = Nothing Else Me.Value = FontInfoConverter.ConvertToXmlString(Value)
        OnPropertyChanged("FontSettings")
      Else
        Me.Value = Nothing
      End If
    End Set
  End Property

  Public Property DefFontSettings() As FontInfo
    Get
      ' Mirrors FontSettings but works on DefValue, and so on DefaultValue itself rather than on a
      ' child row.
      If FontDialog Then
        If DefValue Is Nothing Then
          Return Nothing
        Else
          Dim ret As FontInfo = DefaultFontInfo
          Try
            ret = FontInfoConverter.GetFontInfoFromXmlString(DefValue.ToString)
          Catch ex As Exception
          End Try
          Return ret
        End If
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As FontInfo)
      If FontDialog Then
        If Value Is Nothing Then DefValue = Nothing Else DefValue = FontInfoConverter.ConvertToXmlString(Value)
        OnPropertyChanged("DefFontSettings")
      Else
        DefValue = Nothing
      End If
    End Set
  End Property

  Public ReadOnly Property FontText() As String
    Get
      If FontSettings Is Nothing Then
        Return Nothing
      Else
        ' Gives the family name, then - Style: Italic - Size: 12 for a stored size of 11.6, since
        ' the size is rounded to whole points. Each use of FontSettings here parses the stored XML
        ' again.
        Return $"{FontSettings.Family.Source} - Style: {FontSettings.Style} - Size: {Math.Round(FontSettings.Size, 0)}"
      End If
    End Get
  End Property
  Public ReadOnly Property DefFontText() As String
    Get
      If DefFontSettings Is Nothing Then
        Return Nothing
      Else
        ' Builds the same format from DefFontSettings.
        Return $"{DefFontSettings.Family.Source} - Style: {DefFontSettings.Style} - Size: {Math.Round(DefFontSettings.Size, 0)}"
      End If
    End Get
  End Property

  Public Property PrinterSettings() As PrinterSettings
    Get
      ' Returns Nothing when the printer flag is off or no value is stored. An unreadable stored
      ' string yields a new PrinterSettings, which the framework fills with the system default
      ' printer.
      If PrinterDialog Then
        If Value Is Nothing Then
          Return Nothing
        Else
          Dim ret As PrinterSettings
          Try
            ret = PrinterSettingsExtensions.SettingFromString(Value.ToString)
          Catch ex As Exception
            ret = New PrinterSettings
          End Try
          Return ret
        End If
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As PrinterSettings)
      If PrinterDialog Then
        If Value Is Nothing Then
          Me.Value = Nothing
        Else
          ' Clearing first means the following assignment is compared against a cleared value, so
          ' the serialised settings are written even when they equal what was stored.
          Me.Value = Nothing
          Me.Value = PrinterSettingsExtensions.SettingToString(Value)
        End If
        ' The change is announced under PrinterName. OnPropertyChanged has no case for that name,
        ' so it alone is raised.
        OnPropertyChanged("PrinterName")
      Else
        Me.Value = Nothing
      End If
    End Set
  End Property

  Public Property DefPrinterSettings() As PrinterSettings
    Get
      ' Mirrors PrinterSettings but works on DefValue; a parse failure likewise falls back to a
      ' new PrinterSettings.
      If PrinterDialog Then
        If DefValue Is Nothing Then
          Return Nothing
        Else
          Dim ret As PrinterSettings
          Try
            ret = PrinterSettingsExtensions.SettingFromString(DefValue.ToString)
          Catch ex As Exception
            ret = New PrinterSettings
          End Try
          Return ret
        End If
      Else
        Return Nothing
      End If
    End Get
    Set(ByVal Value As PrinterSettings)
      If PrinterDialog Then
        If Value Is Nothing Then
          DefValue = Nothing
        Else
          DefValue = Nothing
          DefValue = PrinterSettingsExtensions.SettingToString(Value)
        End If
        OnPropertyChanged("DefPrinterName")
      Else
        DefValue = Nothing
      End If
    End Set
  End Property

  Public ReadOnly Property PrinterName() As String
    Get
      ' Each read parses the stored settings twice, once for the check and once for the name.
      If PrinterSettings Is Nothing Then Return Nothing Else Return PrinterSettings.PrinterName
    End Get
  End Property
  Public ReadOnly Property DefPrinterName() As String
    Get
      If DefPrinterSettings Is Nothing Then Return Nothing Else Return DefPrinterSettings.PrinterName
    End Get
  End Property

  Public ReadOnly Property ToolTip() As String
    Get
      ' Builds up to three lines: the description when present, the scope derived from CompNbr and
      ' BusinessYearNbr, and the internal code. For example, CompNbr True and BusinessYearNbr
      ' False give the company-only scope line, followed by InternalCode: 1204.
      Dim result As New System.Text.StringBuilder()
      '
      If Not String.IsNullOrWhiteSpace(Me.Desc) Then result.AppendLine(Me.Desc)
      If Me.CompNbr Then
        If Me.BusinessYearNbr Then
          result.AppendLine("Gültigkeitsbereich: Mandant und Geschäftsjahr")
        Else
          result.AppendLine("Gültigkeitsbereich: Mandant")
        End If
      Else
        If Me.BusinessYearNbr Then
          result.AppendLine("Gültigkeitsbereich: Nur Geschäftsjahr")
        Else
          result.AppendLine("Gültigkeitsbereich: Anwendung")
        End If
      End If
      result.Append("InternalCode: ")
      result.Append(Me.InternalCode.ToString())
      '
      Return result.ToString()
    End Get
  End Property

  Public Property DialogType() As DialogType
    Get
      ' Derives the enum from the flags only on the first read while the cache still holds zero.
      ' The init flag stops this from re-running on every read when the derived value is itself
      ' zero.
      If Not isDialogTypeInit AndAlso _dialogType = 0 Then
        isDialogTypeInit = True
        ConvertToEnum()
      End If
      Return _dialogType
    End Get
    Set(ByVal Value As DialogType)
      ' Only a real change is stored and announced. The announcement makes OnPropertyChanged
      ' rewrite the six flags through ConvertFromEnum.
      If _dialogType <> Value Then
        _dialogType = Value
        OnPropertyChanged("DialogType")
      End If
    End Set
  End Property

  Private ReadOnly Property CurrentSysParamData() As SystemParameterData
    Get
      ' Picks the first child row whose company and year match this parameter's scope: the
      ' manager's current company or 0 per CompNbr, and the current year or 0 per BusinessYearNbr.
      ' With CompNbr True, BusinessYearNbr False and current company 3, it matches the row with
      ' company 3 and year 0. A miss stores Nothing, so the search repeats on the next read; a hit
      ' stays cached until a scope change or RestoreValue clears it.
      If GetRelObject(Of SystemParameterData)("CurrentSysParamData") Is Nothing Then
        If CompNbr Then
          If BusinessYearNbr Then
            SetRelObject("CurrentSysParamData", SystemParameterDatas.Where(Function(itm) (itm.CompNbr = Manager.CompanyNr AndAlso itm.BusinessYearNbr = Manager.FinYearNr)).FirstOrDefault)
          Else
            SetRelObject("CurrentSysParamData", SystemParameterDatas.Where(Function(itm) (itm.CompNbr = Manager.CompanyNr AndAlso itm.BusinessYearNbr = 0)).FirstOrDefault)
          End If
        Else
          If BusinessYearNbr Then
            SetRelObject("CurrentSysParamData", SystemParameterDatas.Where(Function(itm) (itm.CompNbr = 0 AndAlso itm.BusinessYearNbr = Manager.FinYearNr)).FirstOrDefault)
          Else
            SetRelObject("CurrentSysParamData", SystemParameterDatas.Where(Function(itm) (itm.CompNbr = 0 AndAlso itm.BusinessYearNbr = 0)).FirstOrDefault)
          End If
        End If
      End If
      Return GetRelObject(Of SystemParameterData)("CurrentSysParamData")
    End Get
  End Property

  Public ReadOnly Property GroupName As String
    Get
      ' Grouped Bool parameters share a name made by joining the module and grouping numbers as
      ' text, so module 3002 with group 5 gives 30025. Every other parameter uses its own key,
      ' forming a group of one.
      If HasGroupingNbr And (ValueType = ValueTypes.Bool) Then
        Return ModuleNbr.ToString() + GroupingNbr.ToString()
      Else
        Return Key.ToString()
      End If
    End Get
  End Property


  Public ReadOnly Property HasGroupingNbr As Boolean
    Get
      ' Zero is the ungrouped marker used by GroupName and Validating.
      Return (GroupingNbr <> 0)
    End Get
  End Property

  Public ReadOnly Property ColorPreviewBrush() As System.Windows.Media.SolidColorBrush
    Get
      ' Value is read as a packed ARGB integer and split into channels for the WPF brush. For
      ' example, -16776961, which is hex FF0000FF, gives alpha 255, red 0, green 0 and blue 255.
      ' Returns Nothing when the color flag is off or no value exists.
      If ColorDialog AndAlso Value IsNot Nothing Then
        Dim drawingColor As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(Me.Value))
        Return New System.Windows.Media.SolidColorBrush With {
            .Color = System.Windows.Media.Color.FromArgb(drawingColor.A, drawingColor.R, drawingColor.G, drawingColor.B)
        }
      Else
        Return Nothing
      End If
    End Get
  End Property

  Public ReadOnly Property DefColorPreviewBrush() As System.Windows.Media.SolidColorBrush
    Get
      ' Applies the same conversion to DefValue, so the default color can be previewed next to the
      ' current one.
      If ColorDialog AndAlso DefValue IsNot Nothing Then
        Dim defColor As System.Drawing.Color = System.Drawing.Color.FromArgb(CInt(Me.DefValue))
        Return New System.Windows.Media.SolidColorBrush With {
            .Color = System.Windows.Media.Color.FromArgb(defColor.A, defColor.R, defColor.G, defColor.B)
        }
      Else
        Return Nothing
      End If
    End Get
  End Property

#End Region 'Misc
#Region " Others "


#End Region ' Others
#Region " Methods "

  Public Overrides Function ToString() As String
    Dim result As New System.Text.StringBuilder
    ' The result reads like 3 - Text: the sort number, then the display text.
    result.Append(SortNbr)
    result.Append(" - ")
    result.Append(DisplayText)
    Return result.ToString()
  End Function

  Public Function GetInfoText(Optional ByVal withInternalNumber As Boolean = False) As String
    Dim result As New System.Text.StringBuilder
    ' With the flag set, the internal code leads, as in 1204 - Text (module). The module part uses
    ' the module's own ToString and is left out when no module is resolved.
    If withInternalNumber Then
      result.Append(InternalCode)
      result.Append(" - ")
    End If
    result.Append(DisplayText)
    '
    If Me.Module IsNot Nothing Then
      result.Append(" (")
      result.Append(Me.Module)
      result.Append(")")
    End If
    '
    Return result.ToString()
  End Function
#End Region ' Methods
#Region "Privates Methoden"

  Protected Overrides Function Validating() As Boolean
    ' Collects every failure instead of stopping at the first, so each offending column gets its
    ' own error before False is returned.
    Dim result As Boolean = True
    '
    If ModuleNbr = 0 Then
      SetColumnError(AppSettingsStrings.ErrorModuleNumberCanNotBeZero, "ModuleNbr")
      result = False
    End If
    If SortNbr < 1 Then
      SetColumnError(GlobalStrings.ErrorSortNbrIsTooSmall, "SortNbr")
      result = False
    End If
    '
    If Me.GroupingNbr <> 0 AndAlso Not Me.ValueType = ValueTypes.Bool Then
      ' A grouping number is only valid on Bool parameters, matching GroupName, which only groups
      ' Bool parameters.
      SetColumnError(AppSettingsStrings.ErrorValueTypeForGroups, "ValueType")
      result = False
    End If
    If Me.ValueType = 0 Then
      SetColumnError(AppSettingsStrings.ErrorMustSelectValueType, "ValueType")
      result = False
    End If
    '
    If Manager.SystemParameters.ExistInternalCode(Me) Then
      ' Uniqueness is decided by the manager's parameter list, which is given this row; this
      ' method does not inspect the other rows itself.
      SetColumnError(AppSettingsStrings.ErrorNotUniqueInternalCode, "InternalCode")
      result = False
    End If
    '
    If Not String.IsNullOrWhiteSpace(Me.InternalFuncName) Then
      ' Only non-blank names are checked, so blank names never clash.
      If (Manager.SystemParameters.ExistInternalFuncName(Me)) Then
        SetColumnError(AppSettingsStrings.ErrorNotUniqueFuncName, "InternalFuncName")
        result = False
      End If
    End If
    '
    Return result
  End Function
  Protected Overloads Overrides Function DeleteReferenceData() As Boolean
    ' No dependent data is deleted or saved here; both hooks simply report success.
    Return True
  End Function
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  Protected Overrides Sub OnPropertyChanging(ByVal propertyName As String)
    Select Case propertyName
      Case "SortNbr"
        ' Runs before the column changes, so SortNbr and ModuleNbr still return the old numbers
        ' here. OnPropertyChanged later passes the old sort number to RefreshSortNbrs.
        _oldSortNbr = SortNbr
      Case "ModuleNbr"
        OldModuleNbr = ModuleNbr
    End Select
    MyBase.OnPropertyChanging(propertyName)
  End Sub

  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    Select Case propertyName
      Case "CompNbr", "BusinessYearNbr"
        ' The scope decides which child row applies, so the cached one is dropped and
        ' CurrentSysParamData searches again on next use.
        SetRelObject("CurrentSysParamData", Nothing)
      Case "Value"
        ' Dependent names are raised on the base directly, so they do not re-enter the cases of
        ' this method.
        MyBase.OnPropertyChanged("Path")
      Case "DefValue"
        MyBase.OnPropertyChanged("DefPath")
      Case "SortNbr"
        ' Uses the old number captured in OnPropertyChanging.
        Me.RefreshSortNbrs(SortNbr, _oldSortNbr)
      Case "GroupingNbr"
        Me.NewCountForSortNbr(Me.ModuleNbr)
      Case "PathDialog", "FileDialog", "PrinterDialog", "ColorDialog", "DateDialog", "FontDialog"
        ' A flag change re-derives the cached enum and announces DialogType on the base.
        ' ConvertFromEnum is therefore not triggered, and the flags are not rewritten in return.
        ConvertToEnum()
        MyBase.OnPropertyChanged("DialogType")
      Case "DialogType"
        ' Writes all six flags so they match the new enum.
        ConvertFromEnum(Me.DialogType)
      Case "DefFontSettings"
        MyBase.OnPropertyChanged("DefFontText")
      Case "FontSettings"
        MyBase.OnPropertyChanged("FontText")
      Case "ValueType"
        ' Only Text values can be passwords, so switching to another type clears IsPassword.
        If Not ValueType = ValueTypes.Text Then
          IsPassword = False
        End If
      Case "IsPassword"
        If ValueType = ValueTypes.Text Then
          ' The flag already holds its new value here. When it is turned off, the stored default
          ' is decrypted in place, and the current value is decrypted and assigned through Value,
          ' which now stores it as plain text. When it is turned on, both are encrypted, and the
          ' Encrypt inside SetValue leaves the already prefixed text unchanged. Enabling it on a
          ' stored abc therefore writes Enc: followed by the Base64 cipher text.
          If Not Me.IsPassword Then
            If DefaultValue IsNot Nothing Then DefaultValue = Decrypt(DefaultValue)
            If CurrentSysParamData IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CurrentSysParamData.Value) Then
              Value = Decrypt(CurrentSysParamData.Value)
            End If
          Else
            If DefaultValue IsNot Nothing Then DefaultValue = Encrypt(DefaultValue)
            If CurrentSysParamData IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CurrentSysParamData.Value) Then
              Value = Encrypt(CurrentSysParamData.Value)
            End If
          End If
        End If
    End Select
    ' Every name, handled or not, is passed to the base last, so subscribers see it after the
    ' dependent work above.
    MyBase.OnPropertyChanged(propertyName)
  End Sub
  ''' <summary>
  ''' Sets all six flags so that at most one is True, matching the chosen enum. Any value not
  ''' listed, including None, clears them all.
  ''' </summary>
  Private Sub ConvertFromEnum(ByVal newDialogType As DialogType)
    Select Case newDialogType
      Case Api.AppSettings.DialogType.Path
        PathDialog = True
        FileDialog = False
        PrinterDialog = False
        ColorDialog = False
        DateDialog = False
        FontDialog = False
      Case Api.AppSettings.DialogType.File
        PathDialog = False
        FileDialog = True
        PrinterDialog = False
        ColorDialog = False
        DateDialog = False
        FontDialog = False
      Case Api.AppSettings.DialogType.Printer
        PathDialog = False
        FileDialog = False
        PrinterDialog = True
        ColorDialog = False
        DateDialog = False
        FontDialog = False
      Case Api.AppSettings.DialogType.Date
        PathDialog = False
        FileDialog = False
        PrinterDialog = False
        ColorDialog = False
        DateDialog = True
        FontDialog = False
      Case Api.AppSettings.DialogType.Color
        PathDialog = False
        FileDialog = False
        PrinterDialog = False
        ColorDialog = True
        DateDialog = False
        FontDialog = False
      Case Api.AppSettings.DialogType.Font
        PathDialog = False
        FileDialog = False
        PrinterDialog = False
        ColorDialog = False
        DateDialog = False
        FontDialog = True
      Case Else ' DialogType.None
        PathDialog = False
        FileDialog = False
        PrinterDialog = False
        ColorDialog = False
        DateDialog = False
        FontDialog = False
    End Select
  End Sub
  ''' <summary>
  ''' Derives the enum from the flags in a fixed priority: Path, File, Printer, Color, Date, Font.
  ''' If several flags are set the first wins, so PathDialog and FontDialog both True give Path. It
  ''' writes the cache directly without raising DialogType.
  ''' </summary>
  Private Function ConvertToEnum() As DialogType
    If PathDialog Then
      _dialogType = Api.AppSettings.DialogType.Path
    ElseIf FileDialog Then
      _dialogType = Api.AppSettings.DialogType.File
    ElseIf PrinterDialog Then
      _dialogType = Api.AppSettings.DialogType.Printer
    ElseIf ColorDialog Then
      _dialogType = Api.AppSettings.DialogType.Color
    ElseIf DateDialog Then
      _dialogType = Api.AppSettings.DialogType.Date
    ElseIf FontDialog Then
      _dialogType = Api.AppSettings.DialogType.Font
    Else
      _dialogType = Api.AppSettings.DialogType.None
    End If
    '
    Return _dialogType
  End Function

  ''' <summary>
  ''' Falls back to DefaultValue only when no child row matches the scope. A matching row with blank
  ''' text yields Nothing, or False for Bool, rather than the default.
  ''' </summary>
  Private Function GetValue() As Object
    'holt sich Wert nach Jahr und Mandant und falls nicht vorhanden, dann Standardwert
    Return If(CurrentSysParamData Is Nothing, ConvertValue(DefaultValue), ConvertValue(CurrentSysParamData.Value))
  End Function

  Private Sub SetValue(ByVal value As Object)
    ' The value becomes its stored string first, which encrypts password text.
    Dim strVal As String = ConvertValue(value)

    If CurrentSysParamData Is Nothing Then
      ' With no matching row, a new one is added to the child collection and cached as current. It
      ' is then stamped with this parameter's key and with the current company and year, or 0
      ' where a scope flag is off, so CurrentSysParamData finds it again later.
      SetRelObject("CurrentSysParamData", SystemParameterDatas.AddNew())
    End If
    With CurrentSysParamData
      .ParamKey = Key
      If CompNbr Then .CompNbr = Manager.CompanyNr Else .CompNbr = 0
      If BusinessYearNbr Then .BusinessYearNbr = Manager.FinYearNr Else .BusinessYearNbr = 0
      .Value = strVal
      ' EndEdit commits the edit on the child row; no Save is called here, unlike RestoreValue.
      .EndEdit()
    End With
  End Sub

  ''' <summary>
  ''' Removes the override for the current scope so that Value falls back to DefaultValue. The
  ''' deletion is saved at once, the cache is cleared and each dependent view is announced. Nothing
  ''' happens when no override exists.
  ''' </summary>
  Public Sub RestoreValue()
    If Not CurrentSysParamData Is Nothing Then
      CurrentSysParamData.Delete()
      CurrentSysParamData.Save(False)
      SetRelObject("CurrentSysParamData", Nothing)
      OnPropertyChanged("Value")
      OnPropertyChanged("Path")
      OnPropertyChanged("FontSettings")
      OnPropertyChanged("FontText")
      OnPropertyChanged("PrinterSettings")
      OnPropertyChanged("PrinterName")
    End If
  End Sub
#End Region ' Privates Methoden
#Region "Konvertierungsmethoden und Verschlüsselung"

  ''' <summary>
  ''' Read direction: parses the stored string by ValueType (1 and 8 Integer, 2 Double, 3, 4, 9
  ''' and 10 DateTime, 5 Boolean, anything else String). Blank or unparsable text gives Nothing instead
  ''' of an error. Callers must expect Nothing for every type except 5, which always yields a
  ''' Boolean.
  ''' </summary>
  Private Function ConvertValue(ByVal value As String) As Object
    'wird für get Value benutzt
    Select Case ValueType
      ' Int and Color share integer parsing, so a color is stored as its packed ARGB number. For
      ' example, the text 42 reads as 42, while 4.2 or letters read as Nothing.
      Case ValueTypes.Int, ValueTypes.Color
        Dim ValueTemp As Integer
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        If Integer.TryParse(value, ValueTemp) Then
          Return ValueTemp
        Else
          Return Nothing
        End If
      ' Parsed with the current culture, matching the write side, which also formats with the
      ' current culture.
      Case ValueTypes.Dec
        Dim ValueTemp As Double
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        If Double.TryParse(value, ValueTemp) Then
          Return ValueTemp
        Else
          Return Nothing
        End If
      Case ValueTypes.Datum, ValueTypes.DateTime, ValueTypes.MonthYear, ValueTypes.FullDate
        Dim ValueTemp As DateTime
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        ' Parsed with the invariant culture, matching the invariant output of the write side;
        ' surrounding spaces are allowed.
        If DateTime.TryParse(value, DateTimeFormatInfo.InvariantInfo, DateTimeStyles.AllowWhiteSpaces, ValueTemp) Then
          Return ValueTemp
        Else
          Return Nothing
        End If
      Case ValueTypes.Bool
        Return ConvertToBoolean(value)
      Case Else
        If String.IsNullOrWhiteSpace(value) Then Return Nothing
        Dim ValueTemp As String = value.ToString()
        ' Decrypt passes text without the marker through unchanged, so plain text stored before
        ' the flag was set still reads as is.
        If Me.IsPassword AndAlso Not String.IsNullOrWhiteSpace(ValueTemp) Then
          Return Decrypt(ValueTemp)
        Else
          Return ValueTemp
        End If
    End Select
  End Function

  ''' <summary>
  ''' Write direction and counterpart of the read overload. Input is turned into text with ToString
  ''' and parsed again, so either a typed value or its text is accepted. Null or unparsable input
  ''' yields an empty string, except for Bool, which always yields 0 or -1.
  ''' </summary>
  Private Function ConvertValue(ByVal value As Object) As String
    'Umwandeln in einen String. Kann je nach Type unterschiedlich gehandelt werden.
    Select Case ValueType
      Case ValueTypes.Int, ValueTypes.Color
        Dim valTemp As Integer
        If value Is Nothing Then
          Return ""
        ElseIf Integer.TryParse(value.ToString, valTemp) Then
          Return valTemp.ToString
        Else
          Return ""
        End If
      Case ValueTypes.Dec
        Dim valTemp As Double
        If value Is Nothing Then
          Return ""
        ElseIf Double.TryParse(value.ToString, valTemp) Then
          ' Formatted with the current culture, so 1.5 becomes 1,5 under a comma-decimal culture,
          ' which the read side then parses under the same culture.
          Return valTemp.ToString
        Else
          Return ""
        End If
      Case ValueTypes.Datum, ValueTypes.DateTime, ValueTypes.MonthYear, ValueTypes.FullDate
        Dim valTemp As DateTime
        If value Is Nothing Then
          Return ""
        ElseIf DateTime.TryParse(value.ToString, valTemp) Then
          ' The input text is parsed with the current culture but written in the invariant general
          ' format, month/day/year with 24-hour time, which is the form the read side parses.
          Return valTemp.ToString(DateTimeFormatInfo.InvariantInfo)
        Else
          Return ""
        End If
      Case ValueTypes.Bool
        Dim valTemp As Boolean
        If value Is Nothing Then
          ' Null and unparsable input are stored as False, which is 0. True is stored as -1,
          ' because CInt(True) is -1 in Visual Basic.
          Return ConvertToBoolean(False)
        ElseIf Boolean.TryParse(value.ToString, valTemp) Then
          Return ConvertToBoolean(valTemp)
        Else
          Return ConvertToBoolean(False)
        End If
      Case Else
        If value Is Nothing Then
          Return ""
        Else
          Dim valTemp As String = value.ToString
          ' Password text is encrypted unless it already carries the marker; see Encrypt.
          If Me.IsPassword AndAlso Not String.IsNullOrWhiteSpace(valTemp) Then
            Return Encrypt(valTemp)
          Else
            Return valTemp
          End If
        End If
    End Select
  End Function

  ''' <summary>
  ''' Numeric text is True only when it converts to 1 or -1. So -1 gives True, 2 gives False, and
  ''' 0.6 rounds to 1 and gives True. Other text must read True or False in any letter case,
  ''' otherwise the result is False, so yes gives False.
  ''' </summary>
  Private Function ConvertToBoolean(ByVal value As String) As Boolean
    If IsNumeric(value) Then
      Return If(CInt(value) = -1 OrElse CInt(value) = 1, -1, 0) <> 0
    Else
      Dim ret As Boolean
      If Not Boolean.TryParse(value, ret) Then Return False
      Return ret
    End If
  End Function

  ''' <summary>
  ''' Stores -1 for True and 0 for False, and the String overload reads both back correctly.
  ''' </summary>
  Private Function ConvertToBoolean(ByVal value As Boolean) As String
    Return CInt(value).ToString()
  End Function

#Region "Verschlüsselung"

  ''' <summary>
  ''' Puts the marker Enc: before the Base64 cipher text produced by the TripleDES helper. Text that
  ''' already contains the marker is returned unchanged, so encrypting twice has no further effect.
  ''' </summary>
  Private Function Encrypt(ByVal DecryptedString As String) As String

    If DecryptedString.Contains("Enc:") Then Return DecryptedString
    Dim encrypted() As Byte = TripleDES.Encrypt(DecryptedString)
    Return "Enc:" & Convert.ToBase64String(encrypted)

  End Function

  ''' <summary>
  ''' Text without the marker passes through unchanged. Otherwise every occurrence of the marker is
  ''' removed and the rest is decoded from Base64 and deciphered, so a remainder that is not valid
  ''' Base64 throws a FormatException.
  ''' </summary>
  Private Function Decrypt(ByVal EncryptedString As String) As String

    If Not EncryptedString.Contains("Enc:") Then Return EncryptedString
    EncryptedString = EncryptedString.Replace("Enc:", "")
    Dim encrypted() As Byte = Convert.FromBase64String(EncryptedString)
    Return TripleDES.Decrypt(encrypted)

  End Function


#End Region 'Verschlüsselung
#End Region ' Konvertierungmetoden und Verschlüsselung
End Class
