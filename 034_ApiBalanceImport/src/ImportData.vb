' Imports a weighing-data file into a tab-delimited temp file and then into the database as
' WasteData rows. StartImportAsync must run first: it loads settings through CheckSysParams,
' detects which of three text layouts the file has and maps each valid line to an
' ImpTempFileRecord. Each record is matched to a container, merged into the previous one when it
' is a double weighing, flagged with ImpErrorCodes and added to the temp file.
' StartSaveTempDataInDB then writes insertable records in one transaction, and SaveProtocol closes
' the DB protocol with counts and the summed durations of both phases.
Imports System.IO
Imports System.Threading
Imports Api.AppSettings
Imports Api.Parts
Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks
Imports Gallanix.Dal

''' <summary>
''' A long-running task whose Log is a DBLogger; progress and the cancellation token Ct are handed
''' to the base class. The fields hold the settings snapshot taken by CheckSysParams, so they only
''' carry loaded values after that call.
''' </summary>
Public Class ImportData : Inherits LongRunningTaskWithLog(Of DBLogger)

#Region "Declarations"

    ''' <summary>
    ''' Filled lazily by the private properties below from BalanceManager.Application; a TryCast
    ''' leaves a field Nothing when the application object holds a different type, and the getter
    ''' then tries again on the next access.
    ''' </summary>
    Private _PartsManager As PartsManager
    Private _AppSettingsManager As AppSettingsManager
    Private _TechnicalDataManager As TechnicalDataManager
    ''' <summary>
    ''' Temp file of the current read; ReadImportFile drops it through DestroyTempFile, InitTempFile
    ''' creates a new one, and Dispose releases it.
    ''' </summary>
    Private _tempFile As ImpTempFile
    ''' <summary>
    ''' Set by ReadImpFile from CheckExistsRecords: True only when the temp file has records and
    ''' every one of them matches existing WasteData; False until a read reaches that check.
    ''' </summary>
    Private _CanSaveToDB As Boolean

    ''' <summary>
    ''' -1 marks a value that is not loaded or not usable; CheckSysParams returns False when the
    ''' helper yields -1, so during an import CheckRecord compares against a loaded maximum.
    ''' </summary>
    Private _maxWeight As Single = -1
    Private _ConsiderZeroWeightAsEmptying As Boolean = False
    Private _TransferUnknownContainersToDB As Boolean = False

    ''' <summary>
    ''' Window for DoubleWeighings in CheckRecord, converted to seconds there, e.g. 5 gives 300
    ''' seconds.
    ''' </summary>
    Private _TimeLimitForDoubleWeighingsInMinutes As Integer
    Private _CreateCopyOfFilePerImport As Boolean
    Private _FolderPath4FileCopies As String
    Private _NameForReadTargoFile As String

    Private _FolderPath4LogFiles As String

    '= Timer-Variables for Logging Start
    Private durationPart1 As Integer
    ''' <summary>
    ''' Seconds spent in the read phase and in the save phase; SaveProtocol logs their sum.
    ''' </summary>
    Private durationPart2 As Integer
    '= Timer-Variables For Logging Stop

    Private impFileFullPath As String
    ''' <summary>
    ''' CheckSysParams sets TempFilePath to BalanceImport.txt in the log folder; impFileFullPath
    ''' keeps the source path from StartImportAsync so SaveTempDataInDB can rename the file after
    ''' the commit.
    ''' </summary>
    Private _TempFilePath As String

    ''' <summary>
    ''' Summary text built across StartImportAsync, SaveTempDataInDB and SaveProtocol and finally
    ''' stored as Log.Description; StartImportAsync clears it.
    ''' </summary>
    Private _LogDescription As New System.Text.StringBuilder
    Private _BalanceManager As BalanceManager

    ''' <summary>
    ''' Last record actually added to the temp file; CheckRecord compares each new record with it to
    ''' detect double weighings, and merged readings are summed onto this object.
    ''' </summary>
    Private _prevRecord As ImpTempFileRecord

#End Region


#Region "Constructors"

    ''' <summary>
    ''' Only the BalanceManager is validated here; the managers, settings and temp file are obtained
    ''' later.
    ''' </summary>
    Public Sub New(balanceManager As BalanceManager, progress As IProgress(Of ProgressInfo),
                   log As DBLogger, ct As CancellationToken)
        MyBase.New(progress, log, ct)

        If balanceManager Is Nothing Then Throw New ArgumentNullException("balanceManager")
        _BalanceManager = balanceManager

    End Sub

#End Region


#Region "Properties"

#Region "public"

    ''' <summary>
    ''' When blank, InitTempFile falls back to ImpTempFile.GetDefaultFilePath.
    ''' </summary>
    Public Property TempFilePath As String
        Get
            Return _TempFilePath
        End Get
        Set(value As String)
            _TempFilePath = value
        End Set
    End Property

    Friend ReadOnly Property LogDescription As System.Text.StringBuilder
        Get
            Return _LogDescription
        End Get
    End Property


    ''' <summary>
    ''' Nothing before the first read and after DestroyTempFile; SaveProtocol and the save step
    ''' check for that.
    ''' </summary>
    Public ReadOnly Property TempFile As ImpTempFile
        Get
            Return _tempFile
        End Get
    End Property

    ''' <summary>
    ''' Read by the caller after StartImportAsync; CheckExistsRecords decides its value.
    ''' </summary>
    Public ReadOnly Property CanSaveToDB As Boolean
        Get
            Return _CanSaveToDB
        End Get
    End Property

#End Region


#Region "private"

    Private ReadOnly Property BalanceManager As BalanceManager
        Get
            Return _BalanceManager
        End Get
    End Property

    Private ReadOnly Property PartsManager As PartsManager
        Get
            If _PartsManager Is Nothing Then
                _PartsManager = TryCast(BalanceManager.Application.PartsManager, PartsManager)
            End If

            Return _PartsManager
        End Get
    End Property

    Private ReadOnly Property AppSettingsManager As AppSettingsManager
        Get
            If _AppSettingsManager Is Nothing Then
                _AppSettingsManager = TryCast(BalanceManager.Application.AppSettingsManager, AppSettingsManager)
            End If

            Return _AppSettingsManager
        End Get
    End Property

    Private ReadOnly Property TechnicalDataManager As TechnicalDataManager
        Get
            If _TechnicalDataManager Is Nothing Then
                _TechnicalDataManager = TryCast(BalanceManager.Application.TechnicalDataManager, TechnicalDataManager)
            End If

            Return _TechnicalDataManager
        End Get
    End Property

    ''' <summary>
    ''' These getters expose values cached by CheckSysParams and hold their field defaults until it
    ''' has run.
    ''' </summary>
    Public ReadOnly Property MaxWeight As Single
        Get
            Return _maxWeight
        End Get
    End Property

    Public ReadOnly Property ConsiderZeroWeightAsEmptying As Boolean
        Get
            Return _ConsiderZeroWeightAsEmptying
        End Get
    End Property

    Public ReadOnly Property TransferUnknownContainersToDB As Boolean
        Get
            Return _TransferUnknownContainersToDB
        End Get
    End Property

    Public ReadOnly Property TimeLimitForDoubleWeighingsInMinutes As Integer
        Get
            Return _TimeLimitForDoubleWeighingsInMinutes
        End Get
    End Property

    Public ReadOnly Property CreateCopyOfFilePerImport As Boolean
        Get
            Return _CreateCopyOfFilePerImport
        End Get
    End Property

    Public ReadOnly Property FolderPath4FileCopies As String
        Get
            Return _FolderPath4FileCopies
        End Get
    End Property

    Public ReadOnly Property NameForReadTargoFile As String
        Get
            Return _NameForReadTargoFile
        End Get
    End Property

    Public ReadOnly Property FolderPath4LogFiles As String
        Get
            Return _FolderPath4LogFiles
        End Get
    End Property

#End Region

#End Region


#Region "read Import-File"

    ''' <summary>
    ''' Validates the path, resets the temp file, reloads the container list and then dispatches to
    ''' the reader of the first layout whose check accepts the file; returns False when none does.
    ''' Every exception, including those of the checks and readers, is rethrown wrapped in an
    ''' InvalidOperationException, and the end of reading is logged in any case.
    ''' </summary>
    Private Function ReadImportFile(impFilePath As String, ct As CancellationToken) As Boolean

        Try
            If String.IsNullOrWhiteSpace(impFilePath) Then Throw New ArgumentException(BalanceImpStrings.ExNoPath, "impFilePath")
            If Not File.Exists(impFilePath) Then Throw New IO.FileNotFoundException(String.Format(BalanceImpStrings.ExFileNotFound, impFilePath), impFilePath)

            Log.InfoFormat(BalanceImpStrings.LogStartReadFile, impFilePath)

            ' Drops the temp file of any earlier read so InitTempFile creates a new one for this
            ' file.
            DestroyTempFile()
            ' FindCont matches containers in memory against PartsManager.ObjectItems, so the list
            ' is reloaded before parsing.
            PartsManager.ObjectItems.Requery(True)

            ' Order matters: layout 1 only looks at comma counts, layouts 2 and 3 also need a
            ' specific first line, and the first check that accepts the file decides.
            If CheckIsImpFile1(impFilePath) Then
                Return ReadFile1(impFilePath, ct)
            ElseIf CheckIsImpFile2(impFilePath) Then
                Return ReadFile2(impFilePath, ct)
            ElseIf CheckIsImpFile3(impFilePath) Then
                Return ReadFile3(impFilePath, ct)
            Else
                Log.Error(BalanceImpStrings.LogNotValidImportFile)
                Return False
            End If

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorReadingFile, ex)

        Finally
            Log.InfoFormat(BalanceImpStrings.LogEndReadFile, impFilePath)
        End Try

    End Function

#Region "Check-File Version 1"

    'Datei: logDateien*.im
    'Begrenzung: ,
    'Felder: 1-3 benötigt, Datensatzende: nur ein LF
    'Feld1: Datum (00.00.00)
    'Feld2: Uhrzeit (00:00:00)
    'Feld3: Objektnummer/ChipNbr. (0100000000000000)
    'Feld4: Nettogewicht (00000.000)
    'Feld5: Fehlercode (Err/Komma) -> für uns erstmals inaktiv
    'Feld6: Mehrwertsteuersatz
    'Feld7 + 8: Objektnummer + Fantennummer (nicht übernehmen -> Wird über „GetObjPartsFromChip“ ermittelt)

    Private Function CheckIsImpFile1(impFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(impFilePath) Then Throw New ArgumentException(BalanceImpStrings.ExNoPath, "impFilePath")
        If Not File.Exists(impFilePath) Then Throw New IO.FileNotFoundException(String.Format(BalanceImpStrings.ExFileNotFound, impFilePath), impFilePath)

        Try
            ' Layout 1 is recognised when, among the first ten lines, the widest line splits into
            ' exactly 8 comma-separated fields; no header or marker line is needed. A file whose
            ' widest line has 7 or 9 fields is rejected.
            Dim maxLineCount As Integer = 0
            Dim maxColCount As Integer = 0

            ' Code page 1252 is the default, but the True argument lets a byte order mark at the
            ' start of the file override it; every reader here opens the file the same way.
            Using reader As New StreamReader(impFilePath, System.Text.Encoding.GetEncoding(1252), True)

                While reader.EndOfStream = False
                    maxLineCount += 1
                    Dim line As String = reader.ReadLine()
                    Dim cols As String() = line.Split(","c)
                    If maxColCount < cols.Length Then maxColCount = cols.Length
                    If maxLineCount = 10 Then Exit While

                End While
            End Using

            Return maxColCount = 8

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorIdentifyingTheFile, ex)
        End Try

    End Function

#End Region

#Region "read-file 1"

    Private Function ReadFile1(impFilePath As String, ct As CancellationToken) As Boolean
        ' Comma delimiter, exactly 8 fields per data line, the mapping below, and no header line
        ' to skip.
        Return ReadImpFile(impFilePath, ","c, 8, GetImpColMapping1, False, ct)

    End Function


    ''' <summary>
    ''' Maps ImpTempFileRecord property names to zero-based field indexes; NetWheight and
    ''' NetWheightRnd both take field 3, and ErrorCodeOri takes field 4, which CheckRecord tests for
    ''' the text Err.
    ''' </summary>
    Private Shared Function GetImpColMapping1() As Dictionary(Of String, String)
        Dim colMapping As New Dictionary(Of String, String)
        colMapping.Add("OrigObjId", "2")
        colMapping.Add("Date", "0")
        colMapping.Add("Time", "1")
        colMapping.Add("NetWheight", "3")
        colMapping.Add("NetWheightRnd", "3")
        colMapping.Add("ErrorCodeOri", "4")

        Return colMapping

    End Function

#End Region

#Region "Check-File Version 2"

    'Datei: Wagenliste.txt bzw. Wagenliste(*).txt
    'Begrenzung: ;
    'Features:
    'TrennDer Überschriftenzeile(21 Spalten) und Kopfzeilen mit Infolinien (z.B. geplante Kilometer etc.)
    'Kombinierte Felder z.B. Geokoordinaten
    'Feld15-16 für Geokoordinaten -> erstmal abholen (GPS-Setting etc.) im weiteren Schritt auswerten
    'Feld 17 Zeitstempel
    'Feld 11 Chip-Nr der Wage direkt

    'vollständiges Beispiel:
    '       ‘ Einleitungszeilen
    '       ’ Header
    'User;Kunde;Art;Datum Start;Zeit Startdatum;Datum Start;Zeit Startdatum;KM Anfang;KM Ende;Quittung;Netto;Brutto;Tara;Schlüssel da;Schlüssel fehlt;Nord;Ost;Lang;Lat;Zeit GPS;ObjNummer;Zeit

    Private Function CheckIsImpFile2(impFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(impFilePath) Then Throw New ArgumentException(BalanceImpStrings.ExNoPath, "impFilePath")
        If Not File.Exists(impFilePath) Then Throw New IO.FileNotFoundException(String.Format(BalanceImpStrings.ExFileNotFound, impFilePath), impFilePath)

        Try
            ' Layout 2 needs its first line after any sep= lines to start with the fixed header
            ' text and the widest of the first ten counted lines to split into exactly 21
            ' semicolon-separated fields.
            Dim maxLineCount As Integer = 0
            Dim maxColCount As Integer = 0
            Dim firstLine As Boolean = False

            Using reader As New StreamReader(impFilePath, System.Text.Encoding.GetEncoding(1252), True)

                While reader.EndOfStream = False

                    Dim line As String = reader.ReadLine()
                    ' A sep= line declares the delimiter for spreadsheet programs; it is not
                    ' counted, so the header test applies to the following line.
                    If line.StartsWith("sep=") Then Continue While

                    maxLineCount += 1

                    If maxLineCount = 1 Then
                        firstLine = line.StartsWith("nocustomer;customername;type;startdate;starttime;end;kmstart;kmend;quittance;net;tareoubrute;keys;x;north;east;long;lat;date_gps")

                    End If

                    Dim cols As String() = line.Split(";"c)
                    If maxColCount < cols.Length Then maxColCount = cols.Length

                    If maxLineCount = 10 Then Exit While

                End While
            End Using

            ' Tested before the column count, so a file of the right width but with another first
            ' line is not taken as layout 2.
            If Not firstLine Then Return False

            Return maxColCount = 21

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorIdentifyingTheFile, ex)
        End Try

    End Function

#End Region

#Region "read-file 2"

    Private Function ReadFile2(impFilePath As String, ct As CancellationToken) As Boolean
        ' Semicolon delimiter, 21 fields, and True so ReadImpFile skips the first line that is
        ' neither a sep= line nor starts with a semicolon.
        Return ReadImpFile(impFilePath, ";"c, 21, GetImpColMapping2, True, ct)

    End Function


    Private Shared Function GetImpColMapping2() As Dictionary(Of String, String)
        ' Entries with an empty value are ignored by WriteRecordToTempFile. A value with several
        ' indexes is joined into one comma-separated string, which only string properties allow:
        ' GeoPos becomes field 16, a comma and field 15. NetWheight and NetWheightRnd both come
        ' from field 9.
        Dim colMapping As New Dictionary(Of String, String) From {
            {"OrigObjId", "11"},
            {"ObjectNbrFull", ""},
            {"ObjectNbr", ""},
            {"AreaCode", ""},
            {"WasteTypeKey", ""},
            {"FillType", ""},
            {"GrossWheight", ""},
            {"NetWheight", "9"},
            {"TareWheight", "10"},
            {"NetWheightRnd", "9"},
            {"ErrorCodeOri", ""},
            {"StartTime", "4"},
            {"Date", "3"},
            {"Time", "5"},
            {"KmStart", "6"},
            {"KmEnd", "7"},
            {"GeoPos", "16,15"},
            {"GPSDate", "17"},
            {"KollyMode", ""},
            {"KollyFlag", ""},
            {"CalcStatus", ""},
            {"AVRStatus", ""},
            {"ObjectItemKey", ""},
            {"SentOnlineDate", ""},
            {"CarKey", ""},
            {"TourKey", ""},
            {"InvAdressKey", ""},
            {"InvAdressContactKey", ""},
            {"PlaceAdressKey", ""},
            {"PlaceAdressContactKey", ""},
            {"ReadStatus", ""}
        }

        Return colMapping
    End Function

#End Region

#Region "Check-File Version 3"

    'SP Biogas-Targo ist ein Fremdanbieter, wie bei der Version 2 ist die Ausgabefunktion von Targo eigentlich für Excel ausgelegt,
    'da aber dort die ganzen Springendkommazeichen nicht richtig erkannt werden, habe ich die als TSV-Datei. Das ist zwar auch ärgerlich,
    'löst aber recht einfach die Probleme.
    'Zum Format wieder ähnlich wie Version 2:
    'Trennzeichen ist ein Tab als Spaltentrenner (z.Z. gibt es neun Spalten), die auswertbaren Zeilen beginnen alle mit einem Semikolon als letztes Zeichen
    'Alle Zeilen davor sind Zusatzinformationen oder Trennzeilen. Nach den Zusatzinformationen kommt eine Zeile, die die Spaltenüberschriften enthält.
    'Die Spaltenüberschriften selbst sind aus meiner Sicht nutzlos, da meines Wissens keine übermittelte Spalte ihren Namen ändert.
    'Die Spaltenreihenfolge wiederum ist für mich zu 95% fest und wird sich so nur mit einer besonderen Service-Aktion auf dem Programm ändern.
    'Falls das doch eintritt wird einfach die Export-Vorlage angepasst (wie bei den Excel-Tabellen auch schon erfolgt)

    'Die Datei typisch für Version 3 sieht wie folgt aus:

    'sep=
    '[leere Zeile]
    ';Export von Waagendaten [2020-03-03]

    '	Arbeitsgang	Eigener Brutto [kg]	Eigener Tara	Eigener Netto [kg]	Chip	Zeit	Datum	Logo
    ';107-VBS	8501	18730	2420	16310	2577542	14:27:47	03.03.2020	GA+GU 345
    '--------------------------------------------------------------------------------------

    Private Function CheckIsImpFile3(impFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(impFilePath) Then Throw New ArgumentException(BalanceImpStrings.ExNoPath, "impFilePath")
        If Not File.Exists(impFilePath) Then Throw New IO.FileNotFoundException(String.Format(BalanceImpStrings.ExFileNotFound, impFilePath), impFilePath)

        Try
            ' Layout 3 needs its first counted line to start with the fixed export marker text and
            ' the widest of the first ten counted lines to split into exactly 11 tab-separated
            ' fields.
            Dim maxLineCount As Integer = 0
            Dim maxColCount As Integer = 0
            Dim firstLine As Boolean = False

            Using reader As New StreamReader(impFilePath, System.Text.Encoding.GetEncoding(1252), True)

                While reader.EndOfStream = False

                    Dim line As String = reader.ReadLine()
                    If line.StartsWith("sep=") Then Continue While

                    maxLineCount += 1

                    If maxLineCount = 1 Then
                        firstLine = line.StartsWith(";Export von W")

                    End If

                    ' Tab is the delimiter of this layout, so the width is measured on tabs, the
                    ' marker line included.
                    Dim cols As String() = line.Split(ControlChars.Tab)
                    If maxColCount < cols.Length Then maxColCount = cols.Length

                    If maxLineCount = 10 Then Exit While

                End While
            End Using

            If Not firstLine Then Return False

            Return maxColCount = 11

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorIdentifyingTheFile, ex)
        End Try

    End Function

#End Region

#Region "read-file 3"

    Private Function ReadFile3(impFilePath As String, ct As CancellationToken) As Boolean
        ' Tab delimiter, 11 fields per data line and no header line; lines starting with sep= or a
        ' semicolon are dropped by ReadImpFile itself.
        Return ReadImpFile(impFilePath, ControlChars.Tab, 11, GetImpColMapping3, False, ct)

    End Function


    Private Shared Function GetImpColMapping3() As Dictionary(Of String, String)
        ' Field 0 fills both OrigObjId and ObjectNbrFull; when a container is found, FindCont
        ' overwrites ObjectNbrFull from it. CalcStatus gets field 9 here, but CheckRecord sets it
        ' again in each of its branches.
        Dim colMapping As New Dictionary(Of String, String) From {
            {"OrigObjId", "0"},
            {"ObjectNbrFull", "0"},
            {"ObjectNbr", ""},
            {"AreaCode", ""},
            {"WasteTypeKey", ""},
            {"FillType", "1"},
            {"GrossWheight", "2"},
            {"NetWheight", "3"},
            {"TareWheight", "4"},
            {"NetWheightRnd", "5"},
            {"ErrorCodeOri", "6"},
            {"StartTime", ""},
            {"Date", "7"},
            {"Time", "8"},
            {"KmStart", ""},
            {"KmEnd", ""},
            {"GeoPos", ""},
            {"GPSDate", ""},
            {"KollyMode", ""},
            {"KollyFlag", ""},
            {"CalcStatus", "9"},
            {"AVRStatus", ""},
            {"ObjectItemKey", ""},
            {"SentOnlineDate", ""},
            {"CarKey", ""},
            {"TourKey", ""},
            {"InvAdressKey", ""},
            {"InvAdressContactKey", ""},
            {"PlaceAdressKey", ""},
            {"PlaceAdressContactKey", ""},
            {"ReadStatus", ""}
        }

        Return colMapping

    End Function

#End Region

#Region "general read-ImpFile"

    ''' <summary>
    ''' reads the records from the file
    ''' </summary>
    ''' <returns>Boolean: True=no error occurs, False=An error occurs</returns>
    Private Function ReadImpFile(impFilePath As String, delimiter As Char, validColCount As Integer,
                                 colMapping As Dictionary(Of String, String), hasHeader As Boolean,
                                 ct As CancellationToken) As Boolean

        ' Returns False for an empty file or on cancellation and True after the temp file is
        ' saved; every other outcome is a wrapped exception. Lines are parsed one by one into the
        ' temp file, then the already-imported check runs over all records and the temp file is
        ' written.
        Try
            If String.IsNullOrWhiteSpace(impFilePath) Then Throw New ArgumentException(BalanceImpStrings.ExNoPath, "impFilePath")
            If Not File.Exists(impFilePath) Then Throw New IO.FileNotFoundException(String.Format(BalanceImpStrings.ExFileNotFound, impFilePath), impFilePath)
            ' Zero is rejected because no line could match it; a negative count is not checked and
            ' simply lets no line through.
            If validColCount = 0 Then Throw New ArgumentException(BalanceImpStrings.ExInvalidColCount, "validColCount")
            If colMapping Is Nothing Then Throw New ArgumentNullException("colMapping")
            If colMapping.Count = 0 Then Throw New ArgumentException(BalanceImpStrings.ExColMappingIsEmpty, "colMapping")

            'all variables
            Dim validRecCount As Integer = 0
            Dim delimiterArray As Char() = {delimiter}
            Dim srcRecord As String()
            Dim lineStatus As LineStatus = LineStatus.Middle
            Dim isOk As Boolean
            ' Local copy of hasHeader so the flag can be cleared once the header has been skipped.
            Dim sourceFilePathHasHeader As Boolean = hasHeader

            ' The whole file is read once only to size the progress display; MaxCount therefore
            ' includes header and skipped lines.
            MaxCount = File.ReadAllLines(impFilePath).Length
            If MaxCount = 0 Then
                Log.ErrorFormat(BalanceImpStrings.LogFileIsEmpty, impFilePath)
                Return False
            End If

            ' Creates the temp file only if none exists; ReadImportFile has already destroyed the
            ' previous one, and InitTempFile deletes any file left at the path.
            InitTempFile(TempFileMode.Write)

            'set file conditions
            If File.Exists(TempFilePath) Then
                ' OpenWriter is told whether a file is present at TempFilePath at this point.
                TempFile.OpenWriter(True)
            Else
                TempFile.OpenWriter(False)
            End If

            'read file
            Using reader As New StreamReader(impFilePath, System.Text.Encoding.GetEncoding(1252), True)
                ' Eine Zeile lesen
                Report(BalanceImpStrings.ProgStartReading, CurrentCount, CreateProgressText(CurrentCount, MaxCount, Nothing),
                       MaxCount, 0, Nothing)

                While reader.EndOfStream = False
                    Dim line As String = reader.ReadLine()
                    ' Lines starting with sep= or a semicolon are never parsed as data, whatever
                    ' the layout.
                    If line.StartsWith("sep=") OrElse line.StartsWith(";") Then Continue While
                    ' Skips exactly one header line: the first line that got past the filter
                    ' above.
                    If sourceFilePathHasHeader Then
                        sourceFilePathHasHeader = False
                        Continue While
                    End If

                    SetNextProgress(Nothing, 1)
                    Log.TraceFormat("{0} - {1}", CurrentCount, line)
                    If CurrentCount = 0 Then Log.DebugFormat(BalanceImpStrings.LogFirstLineFromFile, line)

                    ' StringSplitOptions.None keeps empty fields, so field positions stay aligned
                    ' with the indexes in the column mapping.
                    srcRecord = line.Split(delimiterArray, StringSplitOptions.None)
                    srcRecord.RemoveSpaces()

                    ' Only lines with exactly validColCount fields become records; for layout 1 a
                    ' line with 7 fields is dropped without a record.
                    If srcRecord.Length = validColCount Then
                        'wichtig für das Leeren des TempFile-Buffers am Ende
                        validRecCount += 1
                        ' First goes to the first valid line, Last only when the reader is at the
                        ' end right after a valid line; if the final line is invalid, no record is
                        ' logged as the last one.
                        If validRecCount = 1 Then
                            lineStatus = LineStatus.First
                        ElseIf reader.EndOfStream Then
                            lineStatus = LineStatus.Last
                        Else
                            lineStatus = LineStatus.Middle
                        End If
                        isOk = WriteRecordToTempFile(srcRecord, colMapping, lineStatus)

                    Else
                        ' Other lines of the wrong width are dropped silently; only those
                        ' containing err/warn reach the log as warnings.
                        If line.IndexOf("err/warn") > -1 Then
                            Log.WarningFormat("{0} - {1}", CurrentCount, line)
                        End If
                    End If

                    If reader.EndOfStream Then Log.DebugFormat(BalanceImpStrings.LogLastLineFromFile, line)

                    'cancel-process?
                    If ct.IsCancellationRequested Then Return False

                End While

                reader.Close()

                ' The progress display becomes indeterminate and cancelling is disabled for the
                ' remaining steps; the token is checked once more after the writer is closed.
                IsIndeterminate = True
                CancelBtnIsDisabled = True
                Report(Nothing, 0, BalanceImpStrings.ProgEndReading, 0, 0, Nothing)

            End Using

            ' Closed here so the existence check and SaveTempFile below see the complete data; the
            ' Finally closes again, which also covers early returns and exceptions.
            TempFile?.CloseWriter()

            'cancel-process?
            If ct.IsCancellationRequested Then Return False

            isOk = True

            Log.InfoFormat(BalanceImpStrings.LogNumberOfRecordsRead, CurrentCount)
            Log.InfoFormat(BalanceImpStrings.LogNumberOfRecordsLoaded, validRecCount)

            Report("Prüfe ob die Wägungen schon einmal importiert wurden...", 0, Nothing, 0, 0, Nothing)

            ' Runs before the temp file is saved, so the AlreadyImported flags it sets on the
            ' records are part of the saved data.
            _CanSaveToDB = CheckExistsRecords()

            SaveTempFile()

            Return isOk

        Catch ex As Exception
            ' The ArgumentExceptions of the guards above are wrapped too, so callers only see
            ' InvalidOperationException.
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorReadingFile, ex)

        Finally
            TempFile?.CloseWriter()
        End Try

    End Function

    ''' <summary>
    ''' Only decides whether WriteRecordToTempFile logs the record in full as the first or the last
    ''' one; Middle is the default.
    ''' </summary>
    Private Enum LineStatus

        Middle
        First
        Last

    End Enum

#End Region

#End Region

#Region "rename and copy files"

    ''' <summary>
    ''' Returns True without doing anything when the file is missing or copying is switched off;
    ''' otherwise copies into FolderPath4FileCopies, creating the folder first, and wraps any
    ''' failure in an InvalidOperationException.
    ''' </summary>
    Private Function CreateFileCopy(impFilePath As String) As Boolean
        If Not File.Exists(impFilePath) Then Return True

        If CreateCopyOfFilePerImport Then
            Dim fileNameOnly As String = Path.GetFileName(impFilePath)

            Try
                If Not Directory.Exists(FolderPath4FileCopies) Then
                    Directory.CreateDirectory(FolderPath4FileCopies)
                End If

                ' The prefix puts year, month and day, an underscore, hours, minutes and seconds
                ' and another underscore before the original name, so copies of the same file made
                ' in different seconds get different names.
                Dim postFix As String = System.DateTime.Now.ToString("yyyyMMdd_HHmmss_")
                Dim fileNameWithPostFix As String = String.Concat(postFix, fileNameOnly)
                Dim destFilePath As String = IO.Path.Combine(FolderPath4FileCopies, fileNameWithPostFix)
                File.Copy(impFilePath, destFilePath)
                Log.InfoFormat(BalanceImpStrings.LogCopyFileSuccessfully, fileNameOnly, FolderPath4FileCopies)

                Return True

            Catch ex As Exception
                Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExCopyFileFailed, fileNameOnly,
                                                                  FolderPath4FileCopies), ex)
            End Try

        End If

        Return True

    End Function


    ''' <summary>
    ''' Renames the imported file, in its own folder, to the name held in NameForReadTargoFile; a
    ''' blank path, a missing file or an unchanged name (compared case-insensitively) ends with True
    ''' without touching the disk.
    ''' </summary>
    Private Function RenameImportedFile(impFilePath As String) As Boolean
        If String.IsNullOrWhiteSpace(impFilePath) Then Return True
        If Not File.Exists(impFilePath) Then Return True

        If Not String.IsNullOrWhiteSpace(NameForReadTargoFile) Then

            Dim fileNameOnly As String = Path.GetFileName(impFilePath)
            Dim folderName As String = Path.GetDirectoryName(impFilePath)
            Dim newFileName As String = NameForReadTargoFile

            If String.Equals(fileNameOnly, newFileName, StringComparison.CurrentCultureIgnoreCase) Then Return True

            Try
                Dim newFilePath As String = IO.Path.Combine(folderName, newFileName)

                ' File.Move does not overwrite, so an earlier file with the target name is deleted
                ' first.
                If File.Exists(newFilePath) Then
                    File.Delete(newFilePath)
                End If

                File.Move(impFilePath, newFilePath)
                Log.InfoFormat(BalanceImpStrings.LogRenameFileSuccessfully, fileNameOnly, newFileName)

                Return True

            Catch ex As Exception
                Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExRenameFileFailed, fileNameOnly,
                                                                  newFileName))

            End Try

        End If

    End Function

#End Region

#Region "check record"

    ''' <summary>
    ''' Validates and enriches one parsed record and returns its accumulated ImpErrorCodes; it also
    ''' changes previousRecord when the two readings form a double weighing. The steps run in a
    ''' fixed order: container lookup, double weighing, average weight, zero weight, maximum weight,
    ''' unknown container.
    ''' </summary>
    Private Function CheckRecord(impRecord As ImpTempFileRecord, previousRecord As ImpTempFileRecord) As ImpErrorCodes

        If impRecord Is Nothing Then Throw New ArgumentNullException()

        Dim foundCont As ObjectItem = Nothing

        ' A blank id or an id of sixteen zeros counts as no container at all (NoCont), which
        ' differs from an id that FindCont cannot resolve (ContNotFound).
        If String.IsNullOrWhiteSpace(impRecord.OrigObjId) OrElse impRecord.OrigObjId = "0000000000000000" Then
            impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.NoCont
            Log.Trace(BalanceImpStrings.LogObjIdIsEmpty)
        Else
            foundCont = FindCont(PartsManager, impRecord)

        End If

        '#2522 Importierte Leerung sind doppelt. 27.04.21
        If Not foundCont Is Nothing AndAlso Not previousRecord Is Nothing AndAlso
           impRecord.OrigObjId = previousRecord.OrigObjId AndAlso
           impRecord.Date = previousRecord.Date AndAlso
           CInt(DateDiff(DateInterval.Second, previousRecord.Time, impRecord.Time)) < TimeLimitForDoubleWeighingsInMinutes * 60 Then

            ' Reached only with a found container and a previous record of the same OrigObjId and
            ' Date whose Time lies less than the limit away; e.g. with a limit of 5 minutes,
            ' previous 10:00:00 and current 10:03:20 give 200 seconds, under 300.
            impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.DoubleWeighings
            previousRecord.ErrorCode = previousRecord.ErrorCode Or ImpErrorCodes.DoubleWeighings

            Log.InfoFormat(BalanceImpStrings.LogDoubleWeighingFound, impRecord.OrigObjId)

            ' The weights are summed onto the previous record and SumCount counts the merged
            ' readings; since this record is then not written and _prevRecord stays unchanged, a
            ' third reading inside the window folds into the same previous record.
            previousRecord.GrossWheight += impRecord.GrossWheight
            previousRecord.NetWheight += impRecord.NetWheight
            previousRecord.NetWheightRnd += impRecord.NetWheightRnd
            previousRecord.TareWheight += impRecord.TareWheight
            previousRecord.SumCount += 1
            previousRecord.CalcStatus = String.Format(BalanceImpStrings.CalcStatusSum, previousRecord.SumCount)

            impRecord.CalcStatus = String.Format(BalanceImpStrings.CalcStatusSum, previousRecord.SumCount)

            ' The DoubleWeighings flag keeps merged records out of the average-weight step below.
            previousRecord.AVRStatus = False
            impRecord.AVRStatus = False
        End If

        'Normalfall für Lochkartenwaage
        If Not String.IsNullOrWhiteSpace(impRecord.ErrorCodeOri) AndAlso String.Equals(impRecord.ErrorCodeOri, "Err", StringComparison.CurrentCultureIgnoreCase) _
           AndAlso impRecord.NetWheightRnd = 0 AndAlso Not impRecord.ErrorCode.HasFlag(ImpErrorCodes.DoubleWeighings) Then

            ' An Err code together with a rounded net weight of 0 means no usable weight was read;
            ' with a known container a substitute comes from the first non-zero average: by object
            ' number, then by area, then by waste type, else 80.
            If Not foundCont Is Nothing Then

                impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.CalcAverageWeight
                Report(BalanceImpStrings.ProgAverageWeightCalculation, -1, Nothing, -1, -1, Nothing)

                Dim existsDefaultWeight As Boolean = False

                Dim avr As Single = BalanceManager.GetAverageWeightByObjectNbr(impRecord.ObjectNbr)
                If avr <> 0 Then
                    impRecord.NetWheightRnd = avr

                Else
                    avr = BalanceManager.GetAverageWeightByArea(impRecord.AreaCode)
                    If avr <> 0 Then
                        impRecord.NetWheightRnd = avr
                    Else
                        avr = BalanceManager.GetAverageWeightByWasteType(impRecord.WasteTypeKey)
                        If avr <> 0 Then
                            impRecord.NetWheightRnd = avr
                        Else
                            existsDefaultWeight = True
                            ' Fixed fallback used when all three averages are 0; the warning below
                            ' reports the same value.
                            impRecord.NetWheightRnd = 80
                        End If
                    End If
                End If

                If existsDefaultWeight Then
                    Log.WarningFormat(BalanceImpStrings.LogContainerSetDefaultWeight, impRecord.ObjectNbrFull, 80)
                Else
                    Log.WarningFormat(BalanceImpStrings.LogContainerSetCalcAverageWeight, impRecord.ObjectNbrFull,
                                      impRecord.NetWheightRnd)
                End If

                impRecord.CalcStatus = BalanceImpStrings.CalcStatusAverageWeight
            Else
                ' Without a container no average can be chosen, so the weight stays 0 and the
                ' zero-weight step below does not apply.
                impRecord.CalcStatus = BalanceImpStrings.CalcStatusNormal
                Log.Debug(BalanceImpStrings.LogContainerWeightNotCalculated, Nothing)
            End If

            impRecord.AVRStatus = False

        Else
            ' Every other record, merged double weighings included, keeps its read weight and gets
            ' the normal status.
            impRecord.CalcStatus = BalanceImpStrings.CalcStatusNormal
            impRecord.AVRStatus = True
        End If

        ' Only the Err branch with a container replaces a 0 weight, so this catches zero weights
        ' taken directly from the file; the Error flag is added only when zero weights are not to
        ' count as emptyings.
        If Not foundCont Is Nothing AndAlso impRecord.NetWheightRnd = 0 Then
            If ConsiderZeroWeightAsEmptying Then
                impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.ZeroWeight
                Log.WarningFormat(BalanceImpStrings.LogContHasZeroWeight, foundCont, impRecord.OrigObjId)
            Else
                impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.ZeroWeight Or ImpErrorCodes.Error
                Log.ErrorFormat(BalanceImpStrings.LogContHasZeroWeight, foundCont, impRecord.OrigObjId)
            End If
        End If

        ' Exceeding the maximum only warns: WeightExceeded is set without the Error flag.
        If impRecord.NetWheightRnd > MaxWeight Then
            impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.WeightExceeded
            Log.WarningFormat(BalanceImpStrings.LogMaximumWeightExceeded, impRecord.NetWheightRnd, MaxWeight)
        End If

        ' Records with no id at all become manual insertions when the setting allows it; ids that
        ' were given but not found keep their error.
        If TransferUnknownContainersToDB AndAlso impRecord.ErrorCode.HasFlag(ImpErrorCodes.NoCont) Then
            impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.ManualInserted
            ' The placeholder is sliced like a real number: first character as waste type, next
            ' two as area code, the rest as object number, here X, XX and XXXXX.
            impRecord.ObjectNbrFull = "XXXXXXXX"
            impRecord.WasteTypeKey = impRecord.ObjectNbrFull.Substring(0, 1)
            impRecord.AreaCode = impRecord.ObjectNbrFull.Substring(1, 2)
            impRecord.ObjectNbr = impRecord.ObjectNbrFull.Substring(3)
            ' Both times get the same fixed base date that CheckDateTimeString puts in front of
            ' time-only values.
            impRecord.Time = New Date(1899, 12, 30)
            impRecord.StartTime = New Date(1899, 12, 30)

            impRecord.AVRStatus = False
        End If

        Return impRecord.ErrorCode

    End Function

#End Region


#Region "find object"

    ''' <summary>
    ''' Resolves the record's container and fills its container fields; returns Nothing and sets
    ''' ContNotFound or FoundMoreThanOneCont plus Error when none or more than one of the given ids
    ''' resolves.
    ''' </summary>
    Private Function FindCont(partsMngr As PartsManager, impRecord As ImpTempFileRecord) As ObjectItem

        If partsMngr Is Nothing Then Throw New ArgumentNullException("partsMngr")
        If impRecord Is Nothing Then Throw New ArgumentNullException("impRecord")

        Dim cont As ObjectItem = Nothing

        Try

            '#2522 Importierte Leerung sind doppelt. 27.04.21
            'Auswerten mehrfach lesender Scanner. 
            'Muss korrekt applizierte Loegung sein und ersetzt die bisherigen Modifikationen
            Dim objIdxs As String()
            ' A scanner may deliver several chip numbers for one reading, separated by commas;
            ' each is looked up on its own.
            objIdxs = impRecord.OrigObjId.Split(","c)

            ' The array has one entry per id, Nothing where no container matched, so index idx
            ' lines up with objIdxs.
            Dim containers() As ObjectItem = FindCont(partsMngr, objIdxs)

            If containers Is Nothing OrElse containers.Length = 0 Then
                impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.ContNotFound Or ImpErrorCodes.Error
                Log.ErrorFormat(BalanceImpStrings.LogContainerNotFound, impRecord.OrigObjId)
            Else
                Dim currentObjIdx As String = ""
                Dim containerCount As Integer = 0
                ' Each found container overwrites the record's fields, so with several hits the
                ' record keeps the values of the last one found while the method itself returns
                ' Nothing.
                For idx As Integer = 0 To containers.Length - 1
                    currentObjIdx = objIdxs(idx)
                    cont = containers(idx)
                    If cont Is Nothing Then
                        Log.TraceFormat(BalanceImpStrings.LogContainerNotFound, currentObjIdx)
                        Continue For
                    End If

                    containerCount += 1
                    impRecord.ContFound = True
                    impRecord.ObjectNbrFull = cont.ObjectIDMan
                    impRecord.ObjectItemKey = cont.Key
                    impRecord.InvAdressKey = cont.InvoiceAdrKey.GetValueOrDefault()
                    impRecord.InvAdressContactKey = cont.InvoiceContactKey.GetValueOrDefault()
                    impRecord.PlaceAdressKey = cont.PlaceAdrKey.GetValueOrDefault()
                    impRecord.PlaceAdressContactKey = cont.PlaceContactKey.GetValueOrDefault()
                    ' ObjectIDMan is sliced into waste type (first character), area code (next
                    ' two) and object number (rest); e.g. 12345678 gives 1, 23 and 45678.
                    impRecord.WasteTypeKey = impRecord.ObjectNbrFull.Substring(0, 1)
                    impRecord.AreaCode = impRecord.ObjectNbrFull.Substring(1, 2)
                    impRecord.ObjectNbr = impRecord.ObjectNbrFull.Substring(3)
                    Log.TraceFormat(BalanceImpStrings.LogContainerFound, currentObjIdx, cont.ToString())

                Next

                If containerCount = 0 Then
                    impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.ContNotFound Or ImpErrorCodes.Error
                    Log.ErrorFormat(BalanceImpStrings.LogContainerNotFound, impRecord.OrigObjId)
                    cont = Nothing

                ElseIf containerCount > 1 Then
                    impRecord.ErrorCode = impRecord.ErrorCode Or ImpErrorCodes.FoundMoreThanOneCont Or ImpErrorCodes.Error
                    Log.ErrorFormat(BalanceImpStrings.LogContainerNotFound, impRecord.OrigObjId)
                    cont = Nothing

                ElseIf objIdxs.Length > 1 Then
                    ' Several ids of which only one resolves are accepted, with a warning.
                    Log.WarningFormat(BalanceImpStrings.LogMoreThanOneChipNumber, currentObjIdx, cont.ToString())

                End If

            End If

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorFindCont, ex)
        End Try

        Return cont

    End Function

    ''' <summary>
    ''' Looks up each id first by WigaNbr and then by its last eight characters against ObjectIDMan,
    ''' both case-insensitively, and returns the hits in input order with Nothing for misses; a
    ''' missing or empty id array gives Nothing.
    ''' </summary>
    Private Shared Function FindCont(partsMngr As PartsManager, objIdxs As String()) As ObjectItem()

        If partsMngr Is Nothing Then Throw New ArgumentNullException("partsMngr")

        If objIdxs Is Nothing OrElse objIdxs.Length = 0 Then Return Nothing

        Dim containers As New List(Of ObjectItem)

        For idx As Integer = 0 To objIdxs.Length - 1

            ' The raw chip number is normalised by CheckId before the first lookup.
            Dim objId As String = CheckId(objIdxs(idx))

            Dim container = partsMngr.ObjectItems.
                            Where(Function(Item As ObjectItem)
                                      Return String.Equals(Item.WigaNbr, objId, StringComparison.InvariantCultureIgnoreCase)
                                  End Function).FirstOrDefault()

            If container Is Nothing Then
                ' Fallback for ids that are already object numbers: only the last eight characters
                ' are compared; an id shorter than eight characters makes Substring throw, which
                ' the caller wraps.
                objId = objId.Substring(objId.Length - 8)
                container = partsMngr.ObjectItems.
                            Where(Function(Item As ObjectItem)
                                      Return String.Equals(Item.ObjectIDMan, objId, StringComparison.InvariantCultureIgnoreCase)
                                  End Function).FirstOrDefault()
            End If

            ' Nothing is added as well, keeping positions aligned with objIdxs.
            containers.Add(container)
        Next

        Return containers.ToArray

    End Function

    ''' <summary>
    ''' Shortens 16-character chip numbers to their last 12 characters unless they begin with 004;
    ''' blank values, other lengths and ids starting with 004 come back unchanged. For example a
    ''' 16-character id starting with 0100 loses its first four characters.
    ''' </summary>
    Private Shared Function CheckId(objId As String) As String

        If String.IsNullOrWhiteSpace(objId) Then Return objId
        If objId.Length <> 16 Then Return objId
        If objId.StartsWith("004") Then Return objId

        Dim idx As Integer = objId.Length - 12
        objId = objId.Substring(idx)

        Return objId

    End Function

#End Region


#Region "read tempfile for check records"

    ''' <summary>
    ''' Marks each temp record that already exists as WasteData with AlreadyImported plus Error and
    ''' returns True only when every record was found; a missing or empty temp file gives False.
    ''' </summary>
    Private Function CheckExistsRecords() As Boolean

        If TempFile Is Nothing Then Return False
        If TempFile.Records.Count = 0 Then Return False

        ' Only WasteData within the file's date range is loaded, from the earliest to the latest
        ' record date.
        Dim startDate As Date = TempFile.Records.Min(Function(itm) itm.Date)
        Dim endDate As Date = TempFile.Records.Max(Function(itm) itm.Date)
        Dim wasteDatas As List(Of WasteData) = BalanceManager.GetWasteDatas(startDate, endDate).ToList

        Dim existsCount As Integer

        For Each impTempRec In TempFile.Records
            If wasteDatas.IsImpRecExists(impTempRec) Then
                existsCount += 1
                impTempRec.ErrorCode = impTempRec.ErrorCode Or ImpErrorCodes.AlreadyImported Or ImpErrorCodes.Error
            End If
        Next

        Return TempFile.Records.Count = existsCount

    End Function

#End Region

#Region "write tempfile"

    Private Function WriteRecordToTempFile(srcRecord As String(), colMapping As Dictionary(Of String, String),
                                           lineStatus As LineStatus) As Boolean

        ' Builds an ImpTempFileRecord from one split line by following the column mapping, runs
        ' CheckRecord against the previous record and adds the result to the temp file unless it
        ' was merged as a double weighing. Any failure, a conversion error included, is rethrown
        ' wrapped and ends the whole read.
        Try

            If srcRecord Is Nothing Then Throw New ArgumentNullException("srcRecord")
            If colMapping Is Nothing Then Throw New ArgumentNullException("colMapping")
            If colMapping.Count = 0 Then Throw New ArgumentException(BalanceImpStrings.ExColMappingIsEmpty, "colMapping")
            If srcRecord.Length = 0 Then Throw New ArgumentException(BalanceImpStrings.ExRecordIsEmpty, "srcRecord")

            'Check Length of col-mapping
            Dim colCount As Integer = colMapping.Where(Function(itm) Not String.IsNullOrWhiteSpace(itm.Value) AndAlso
                                                           itm.Value <> "-1").Count
            ' colCount is the number of mapped entries, not the highest index; layout 2 has 11
            ' mapped entries against 21 fields, so the check passes, and an index beyond the
            ' record would still fail later.
            If srcRecord.Length < colCount Then Throw New ArgumentException(BalanceImpStrings.ExRecordMappingError,
                                                                            "srcRecord")

            Dim tmpRecord As New ImpTempFileRecord

            For Each itm In colMapping
                If Not String.IsNullOrWhiteSpace(itm.Value) AndAlso itm.Value <> "-1" Then
                    ' A mapping value may list several field indexes separated by commas; each
                    ' must parse as an integer, otherwise CInt throws.
                    Dim srcIdx() As String = itm.Value.Split(","c)

                    If srcIdx.Length = 0 Then Continue For

                    For i As Integer = 0 To srcIdx.Length - 1

                        Dim srcIdxInt As Integer = CInt(srcIdx(i))
                        ' An empty source field leaves the property unchanged.
                        If String.IsNullOrWhiteSpace(srcRecord(srcIdxInt)) Then Continue For

                        ' The mapping key must name a property that ImpTempFileRecord.GetProperty
                        ' can find, including the spelling Wheight; otherwise the read stops.
                        Dim prop As System.ComponentModel.PropertyDescriptor = ImpTempFileRecord.GetProperty(itm.Key)
                        If prop Is Nothing Then Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExColNameFromMappingNotFound,
                                                                                                  itm.Key))

                        ' Only string properties may be combined from several fields; a second
                        ' index on any other type throws.
                        If prop.PropertyType IsNot GetType(String) AndAlso i > 0 Then
                            Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExCombiningIsNotAllowed,
                                                                              prop.Name))
                        End If

                        If prop.PropertyType Is GetType(Date) Then
                            Dim dateValue As Date
                            ' Time-only fields get a date prefix first; Date.TryParse uses the
                            ' current culture, so day and month order follow the machine settings.
                            If Not Date.TryParse(CheckDateTimeString(srcRecord(srcIdxInt)), dateValue) Then Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExDateConvertingError,
                                                                                                                                                            srcRecord(srcIdxInt)))
                            prop.SetValue(tmpRecord, dateValue)

                        ElseIf prop.PropertyType Is GetType(Single) Then
                            Dim snglValue As Single = 0
                            ' Single.TryParse also uses the current culture, so the file's decimal
                            ' separator must match it; 00012.500 reads as 12.5 only where the
                            ' point is the decimal separator.
                            If Not Single.TryParse(srcRecord(srcIdxInt), snglValue) Then Throw New InvalidOperationException(String.Format(BalanceImpStrings.ExSingleConvertingError,
                                                                                                                                           srcRecord(srcIdxInt)))
                            prop.SetValue(tmpRecord, snglValue)

                        Else
                            Dim convertedValue As Object = CTypeDynamic(srcRecord(srcIdxInt), prop.PropertyType)

                            ' For a second index the converted text is appended to the value
                            ' already set, joined by a comma.
                            If i > 0 Then
                                If convertedValue IsNot Nothing Then prop.SetValue(
                                    tmpRecord, prop.GetValue(tmpRecord).ToString & "," & convertedValue.ToString)
                            Else
                                prop.SetValue(tmpRecord, convertedValue)
                            End If

                        End If

                    Next

                End If

            Next

            ' CheckRecord may change _prevRecord in place when this record is a double weighing.
            CheckRecord(tmpRecord, _prevRecord)

            If Not tmpRecord.ErrorCode.HasFlag(ImpErrorCodes.DoubleWeighings) Then

                WriteRecordToTempFile(tmpRecord)
                ' Only written records become the comparison base, so merged readings never
                ' replace it.
                _prevRecord = tmpRecord

            End If

            ' Only the first and the last valid line are logged in full.
            If lineStatus = LineStatus.First Then
                Log.InfoFormat(BalanceImpStrings.LogFirstRecordFromFile, tmpRecord.GetLogText(True))
            ElseIf lineStatus = LineStatus.Last Then
                Log.InfoFormat(BalanceImpStrings.LogLastRecordFromFile, tmpRecord.GetLogText(True))
            End If

            Return True

        Catch ex As Exception
            Throw New InvalidOperationException(BalanceImpStrings.ExWriteRecordToTempFile, ex)
        End Try

    End Function

    ''' <summary>
    ''' Prefixes a time-only value with a fixed day so Date.TryParse yields a full date-time; values
    ''' containing a point or a hyphen are taken to carry a date already, and values without a colon
    ''' pass through unchanged. For example 14:27:47 gets the day in front, while a dotted date
    ''' stays as it is.
    ''' </summary>
    Private Function CheckDateTimeString(value As String) As String
        If String.IsNullOrWhiteSpace(value) Then Return value
        If value.IndexOf("."c) > -1 OrElse value.IndexOf("-"c) > -1 Then Return value
        If value.IndexOf(":"c) = -1 Then Return value

        Return String.Concat("30.12.1899 ", value)

    End Function

    ''' <summary>
    ''' Adds one finished record; the temp file must have been created by InitTempFile.
    ''' </summary>
    Private Sub WriteRecordToTempFile(tmpRecord As ImpTempFileRecord)

        If tmpRecord Is Nothing Then Throw New ArgumentNullException("tmpRecord")
        If TempFile Is Nothing Then Throw New InvalidOperationException(BalanceImpStrings.ExTempFileNotInitialized)

        TempFile.Add(tmpRecord)

    End Sub


    ''' <summary>
    ''' Persists the records held in the temp file; does nothing when there is no temp file.
    ''' </summary>
    Private Sub SaveTempFile()

        'Save TempFile-Data
        TempFile?.WriteFile()

    End Sub

#End Region


#Region "init tempfile"

    ''' <summary>
    ''' Creates the temp file only if none exists, deleting any file left at the target path first
    ''' so records of an earlier run are not mixed in; tab is the delimiter, and mode only matters
    ''' on creation.
    ''' </summary>
    Private Sub InitTempFile(mode As TempFileMode)

        If _tempFile Is Nothing Then
            If String.IsNullOrWhiteSpace(TempFilePath) Then
                File.Delete(ImpTempFile.GetDefaultFilePath)
                _tempFile = New ImpTempFile(mode, Nothing, ControlChars.Tab)
            Else
                File.Delete(TempFilePath)
                _tempFile = New ImpTempFile(mode, TempFilePath, ControlChars.Tab)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Also called at the start of every read and from Dispose.
    ''' </summary>
    Friend Sub DestroyTempFile()

        If _tempFile IsNot Nothing Then
            _tempFile.Dispose()
            _tempFile = Nothing
        End If

    End Sub

#End Region


#Region "save temp-data to DB"

    ''' <summary>
    ''' Writes each insertable temp record that does not exist yet into WasteDatas within a single
    ''' transaction, counting new, existing and skipped records, then commits, renames the source
    ''' file and requeries the collections. Any failure rolls back and is rethrown wrapped.
    ''' </summary>
    Private Function SaveTempDataInDB() As Boolean

        If TempFile Is Nothing Then Throw New InvalidOperationException(BalanceImpStrings.ExTempFileIsNotOpen)
        If TempFile.Records.Count = 0 Then Throw New InvalidOperationException(BalanceImpStrings.ExTempRecordIsEmpty)

        ' Existing data is loaded once for the file's date range, and the same collection receives
        ' the new rows.
        Dim startDate As Date = TempFile.Records.Min(Function(itm) itm.Date)
        Dim endDate As Date = TempFile.Records.Max(Function(itm) itm.Date)
        Dim wasteDatas As WasteDatas = BalanceManager.GetWasteDatas(startDate, endDate)
        Dim existingWDatas As List(Of WasteData) = wasteDatas.ToList

        '#2550 Die Transaction zu lange 27.05.21
        GallanixDataSet.GetInstance.BeginTransaction()

        Dim isOk As Boolean

        Try
            Dim countNew As Integer
            Dim countExists As Integer
            Dim countSkipped As Integer
            Dim wDataNew As WasteData

            wasteDatas.BeginBulkImport()

            Dim recordCount As Integer = TempFile.Records.Count
            Dim counter As Integer = 0

            Report(BalanceImpStrings.LogStartStoreToDB, counter, CreateProgressText(counter, recordCount, Nothing), recordCount,
                   0, Nothing)

            For Each impTempRec In TempFile.Records
                counter += 1
                Report(BalanceImpStrings.ProgTextStoreData, counter, CreateProgressText(counter, recordCount, Nothing), -1,
                       -1, Nothing)

                ' Records that CanInsert rejects are counted as skipped without further checks.
                If impTempRec.CanInsert() Then

                    If Not existingWDatas.IsImpRecExists(impTempRec) Then

                        'if exists app-setting -> skip when netto-weight is zero
                        If AppSettingsHelper.GetSkipZeroWasteData(AppSettingsManager) AndAlso impTempRec.NetWheightRnd = 0 Then
                            ' With the skip setting on, a zero weight is only logged; with it off,
                            ' zero-weight rows are inserted.
                            Log.WarningFormat(BalanceImpStrings.SkippedZeroWasteData, impTempRec.ObjectNbrFull)
                        Else
                            ' The new row exists before the container is known to be active, which
                            ' is why the inactive case below cancels it.
                            wDataNew = wasteDatas.AddNew
                            ' All matching properties are copied except ErrorCode, which is stored
                            ' afterwards as text of the flags value.
                            impTempRec.CopyPropertyValues(wDataNew, "ErrorCode")

                            Dim wdCont As ObjectItem = TryCast(wDataNew.ObjectItem, ObjectItem)
                            If Not wdCont Is Nothing Then
                                'Be careful with property IsActive, it must same Designer-Property
                                'ObjectItem.IsActive -> ReadOnly-Property --> leads to AUtil error (Balancemanager.ProcessWdata)
                                'ObjectItem.Active   -> Property            --> no error
                                If Not wdCont.IsActiv Then
                                    ' Inactive containers skip the rest of this pass: the new row
                                    ' is taken out again and counted as skipped, not as new.
                                    Log.WarningFormat(BalanceImpStrings.SkippedContainerNotActiveWasteData,
                                                      wDataNew.ObjectNbrFull)
                                    wDataNew.Cancel()
                                    countSkipped += 1
                                    Continue For
                                Else
                                    wDataNew.UpdateAdressTexts()
                                End If
                            End If

                            'updates for Wagendaten are not necessary (there are Time of Date and Kms not used)
                            'So it is no necessary to reload the current Cont and GetKmsPerWaschain
                            wDataNew.ErrorCode = CStr(impTempRec.ErrorCode)
                            ' Computed last so the checksum covers the copied values and the error
                            ' code.
                            wDataNew.CheckSum = wDataNew.CreateCheckSum()
                            countNew += 1
                        End If
                    Else
                        Log.TraceFormat(BalanceImpStrings.LogRecordNotImported, impTempRec.CreateLine())
                        countExists += 1
                    End If
                Else
                    countSkipped += 1
                End If
            Next

            IsIndeterminate = True
            Report(Nothing, 0, BalanceImpStrings.ProgTextStoreData, 0, 0, Nothing)

            ' Save and commit come after the loop, so the whole file is stored as one unit or, on
            ' an exception, rolled back as one.
            wasteDatas.Save(False)

            GallanixDataSet.GetInstance.CommitTransaction()
            Log.InfoFormat(BalanceImpStrings.LogSaveCountOfSuccess, countNew)
            LogDescription.AppendLine(String.Format(BalanceImpStrings.LogSaveCountOfSuccess, countNew))
            Log.InfoFormat(BalanceImpStrings.LogSaveCountOfExists, countExists)
            Log.InfoFormat(BalanceImpStrings.LogSaveCountOfSkipped, countSkipped)

            'Rename the imported file
            RenameImportedFile(impFileFullPath)

            BalanceManager.TryRequeryCollections(False)

            isOk = True

        Catch ex As Exception
            isOk = False
            ' The transaction began before the Try, so each exception raised inside it rolls back.
            GallanixDataSet.GetInstance.RollbackTransaction()
            Throw New InvalidOperationException(BalanceImpStrings.ExErrorSaveTempDataInDB, ex)

        End Try

        Return isOk

    End Function

#End Region


#Region "check SysParams"

    ''' <summary>
    ''' Loads the import settings into the fields and returns False on the first unusable one: a
    ''' maximum weight of -1 or an invalid copy or log folder path. It also sets TempFilePath, so it
    ''' must run before a read.
    ''' </summary>
    Public Function CheckSysParams() As Boolean

        'Get SysParameter
        _maxWeight = AppSettingsHelper.GetWarningMaxWeight(AppSettingsManager)
        If _maxWeight = -1 Then
            Return False
        End If

        _ConsiderZeroWeightAsEmptying = AppSettingsHelper.GetConsiderZeroWeightAsEmptying(AppSettingsManager)
        _TransferUnknownContainersToDB = AppSettingsHelper.GetTransferUnknownContainersToDB(AppSettingsManager)

        _TimeLimitForDoubleWeighingsInMinutes =
            AppSettingsHelper.GetTimeLimitForDoubleWeighingsInMinutes(AppSettingsManager)
        _CreateCopyOfFilePerImport = AppSettingsHelper.GetCreateCopyOfFilePerImport(AppSettingsManager)
        _FolderPath4FileCopies = AppSettingsHelper.GetFolderPath4FileCopies(AppSettingsManager)

        If Not AppSettingsHelper.IsSysParamPathValidMsg(AppSettingsManager, SysParam.FolderPath4FileCopies) Then
            Return False
        End If

        _NameForReadTargoFile = AppSettingsHelper.GetNameForReadTargoFile(AppSettingsManager)

        _FolderPath4LogFiles = AppSettingsHelper.GetFolderPath4LogFiles(AppSettingsManager)
        If Not AppSettingsHelper.IsSysParamPathValidMsg(AppSettingsManager, SysParam.FolderPath4LogFiles) Then
            Return False
        End If

        ' The temp file lives in the log folder under a fixed name and is replaced by each read.
        TempFilePath = Path.Combine(FolderPath4LogFiles, "BalanceImport.txt")

        Return True

    End Function

    ''' <summary>
    ''' Reads each value again from the settings rather than from the fields; Ja and Nein are the
    ''' texts for Boolean values.
    ''' </summary>
    Private Sub SysParamToLog()

        Log.Info(BalanceImpStrings.LogSysParamInfo)
        Log.InfoFormat("{0}: {1}", AppSettingsManager.GetSysParamName(SysParam.MaxWeight),
                       AppSettingsHelper.GetWarningMaxWeight(AppSettingsManager))
        Log.InfoFormat("{0}: {1}", AppSettingsManager.GetSysParamName(SysParam.ConsiderZeroWeightAsEmptying),
                       AppSettingsHelper.GetConsiderZeroWeightAsEmptying(AppSettingsManager).ToLogLocalizedOutput("Ja", "Nein"))
        Log.InfoFormat("{0}: {1}",
                       AppSettingsManager.GetSysParamName(SysParam.TransferUnknownContainersToDB),
                       AppSettingsHelper.GetTransferUnknownContainersToDB(AppSettingsManager).
                           ToLogLocalizedOutput("Ja", "Nein"))
        Log.InfoFormat("{0}: {1}",
                       AppSettingsManager.GetSysParamName(SysParam.TimeLimitForDoubleWeighingsInMinutes),
                       AppSettingsHelper.GetTimeLimitForDoubleWeighingsInMinutes(AppSettingsManager))
        Log.InfoFormat("{0}: {1}", AppSettingsManager.GetSysParamName(SysParam.CreateCopyOfFilePerImport),
                       AppSettingsHelper.GetCreateCopyOfFilePerImport(AppSettingsManager).
                           ToLogLocalizedOutput("Ja", "Nein"))
        Log.InfoFormat("{0}: {1}", AppSettingsManager.GetSysParamName(SysParam.FolderPath4FileCopies),
                       AppSettingsHelper.GetFolderPath4FileCopies(AppSettingsManager))
        Log.InfoFormat("{0}: {1}",
                       AppSettingsManager.GetSysParamName(SysParam.NameForReadTargoFile),
                       AppSettingsHelper.GetNameForReadTargoFile(AppSettingsManager))
        Log.InfoFormat("{0}: {1}", AppSettingsManager.GetSysParamName(SysParam.FolderPath4LogFiles),
                       AppSettingsHelper.GetFolderPath4LogFiles(AppSettingsManager))

    End Sub

#End Region


#Region "destroy - implements iDisposable"

    ''' <summary>
    ''' Releases the temp file before the base class disposes the rest.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)

        DestroyTempFile()

        MyBase.Dispose(disposing)

    End Sub

#End Region


#Region "start import threading"

    ''' <summary>
    ''' Runs the read phase: loads settings, starts a new protocol and reads the file on a worker
    ''' thread into the temp file. checkOnly only suppresses the file copy and renames the protocol;
    ''' the read itself is the same. Exceptions are logged as fatal and give False, and the read
    ''' duration is kept for SaveProtocol.
    ''' </summary>
    Public Async Function StartImportAsync(impFilePath As String, checkOnly As Boolean) As Task(Of Boolean)

        '**********************************************************************************************************    
        'Read Import per Task
        '**********************************************************************************************************    

        Dim readIsOk As Boolean
        Dim startTimeRead As Date = System.DateTime.Now

        ' Without valid settings nothing is logged and no protocol is started.
        If Not CheckSysParams() Then Return False

        Me.impFileFullPath = impFilePath

        Dim progressText As String
        If checkOnly Then
            progressText = "Prüfung Wägedatenimport"
        Else
            progressText = "Wägedatenimport"
        End If


        ' Opens a fresh protocol whose name is the progress text with a date added.
        Log.InitNewProtocol(TechnicalDataManager, ProtcolTypeCode.BalanceImport,
                            DBLogger.AddDateToProtName(progressText), "")

        _LogDescription.Clear()

        SysParamToLog()

        Log.InfoFormat(BalanceImpStrings.LogImportFilePath, impFilePath)
        _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionFile, impFilePath))


        Log.InfoFormat(BalanceImpStrings.LogStartImport, startTimeRead.ToString("G"))
        _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionStartTime, startTimeRead.ToString("G")))

        Try
            ' The token is also passed to Task.Run, so a cancellation before the task starts makes
            ' the Await throw, which the Catch turns into False.
            readIsOk = Await System.Threading.Tasks.Task.Run(Function()

                                                                 'Create a Copy of the File (Option-)

                                                                 If Not checkOnly Then
                                                                     ' A failed copy throws rather than returning False,
                                                                     ' so the read does not start in that case.
                                                                     If Not CreateFileCopy(impFilePath) Then Return False
                                                                 End If

                                                                 'Write tempFile
                                                                 Return ReadImportFile(impFilePath, Ct)

                                                             End Function, Ct)

        Catch ex As Exception
            readIsOk = False
            Log.Fatal(ex)

        Finally
            Dim endTimeRead As Date = System.DateTime.Now
            ' Whole seconds between start and end, as DateDiff counts them.
            durationPart1 = CInt(DateDiff(DateInterval.Second, startTimeRead, endTimeRead))

        End Try

        Return readIsOk

    End Function

#End Region


#Region "start save temp-data in db threading"

    ''' <summary>
    ''' Runs SaveTempDataInDB on a worker thread; exceptions become a fatal log entry and False, and
    ''' the duration is kept for SaveProtocol.
    ''' </summary>
    Public Async Function StartSaveTempDataInDB() As Task(Of Boolean)

        '**********************************************************************************************************    
        'Save Import per Task
        '**********************************************************************************************************    

        Dim saveIsOk As Boolean
        Dim startTimeSave As Date = System.DateTime.Now
        Log.Info(BalanceImpStrings.LogStartStoreToDB)
        Try

            saveIsOk = Await System.Threading.Tasks.Task.Run(Function() SaveTempDataInDB())

        Catch ex As Exception
            saveIsOk = False
            Log.Fatal(ex)

        Finally
            Dim endTimeSave As Date = System.DateTime.Now
            durationPart2 = CInt(DateDiff(DateInterval.Second, startTimeSave, endTimeSave))
            Log.Info(BalanceImpStrings.LogEndStoreToDB)

        End Try

        Return saveIsOk

    End Function

#End Region


#Region "save Protocol"

    ''' <summary>
    ''' Finishes the protocol: appends counts from the temp file and the total duration to the
    ''' description, stores it in Log.Description and saves the protocol asynchronously.
    ''' </summary>
    Public Async Function SaveProtocol() As Task

        If Log Is Nothing Then Exit Function

        '**********************************************************************************************************    
        'Save Log-Results
        '**********************************************************************************************************    

        'handle End of Protocol

        Dim now As Date = System.DateTime.Now

        '#2526 Von der Waagenlisten-Datei zur Wägungsliste (Datendatei und Protokoll) 27.05.21
        If TempFile IsNot Nothing Then
            ' Only possible when a read created a temp file; the counts come from the records it
            ' holds.
            _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionFirstCont, TempFile.GetFirstCont()))
            _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionLastCont, TempFile.GetLastCont()))
            _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionCountOfValidLines, TempFile.GetRecCountOfCanInsert()))
            _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionCountOfInvalidLines, TempFile.GetRecCountOfErrors()))
        End If

        ' Sum of read and save seconds; a phase that did not run contributes its field's current
        ' value.
        Log.InfoFormat(BalanceImpStrings.LogProcessTime, durationPart1 + durationPart2)
        _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogProcessTime, durationPart1 + durationPart2))
        Dim text As String = String.Format(BalanceImpStrings.LogEndOfImport, now.ToString("G"))
        Log.InfoFormat(BalanceImpStrings.LogEndOfImport, now.ToString("G"))
        _LogDescription.AppendLine(String.Format(BalanceImpStrings.LogDescriptionEndTime, now.ToString("G")))

        Log.Description = _LogDescription.ToString()

        IsIndeterminate = True
        CancelBtnIsDisabled = True
        Report("Protokoll wird gespeichert...", 0, Nothing, 0, 0, Nothing)
        Await Log.SaveProtocolAsync("", "")
        Report(text, 0, Nothing, 0, 0, Nothing)

    End Function

#End Region


End Class
