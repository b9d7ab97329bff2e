Imports System.Linq
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Erzeugt die API-Tabellenpläne für die unterschiedlichen Reportmodi.
''' </summary>
''' <remarks>
''' <c>tblASReports</c> und <c>tblASReportTree</c> werden nach Exportmodus und Auswahl
''' gefiltert. <c>tblASReportSorts</c>, <c>tblASTables</c>, <c>tblASViews</c>
''' und Parameterdaten werden über referenzielle WHERE-Ausdrücke begrenzt.
''' </remarks>
Public NotInheritable Class TableCatalog

    '----------------------------------------------------------------------------------------------------------------------------------
    ' Konstruktoren/Destruktoren
    '----------------------------------------------------------------------------------------------------------------------------------
    Private Sub New()
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------
    ' Member
    '----------------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Liefert die Tabellen für einen Exportmodus ohne Reportauswahl.
    ''' </summary>
    Public Shared Function CreateTables(ByVal mode As ExportMode) As IReadOnlyList(Of TableInfo)
        ' Without a selection, SingleReport and ReportGroup throw InvalidOperationException, so
        ' this overload suits only the other modes.
        Return CreateTables(mode, Nothing)
    End Function

    ''' <summary>
    ''' Liefert die Tabellen für einen Exportmodus inklusive referenzieller Tabellenfilter.
    ''' </summary>
    Public Shared Function CreateTables(ByVal mode As ExportMode, ByVal selection As ExportSelection) As IReadOnlyList(Of TableInfo)
        ' Rejects casts to undefined values such as CType(0, ExportMode) before any filter is
        ' built.
        ValidateMode(mode)

        ' Variables mode carries no report data, so no report filter is built.
        If mode = ExportMode.Variables Then
            Return New List(Of TableInfo) From {New TableInfo("tblASParameterTypes")}
        End If

        ' Each filter is nested as the subquery of the next one. For UserReports: "SystemReport =
        ' 0" becomes "ReportKey IN (SELECT [Key] FROM tblASReports WHERE SystemReport = 0)", which
        ' becomes "ParamKey IN (SELECT [Key] FROM tblASParameters WHERE ReportKey IN (...))". A
        ' Nothing report filter (AllReports) stays Nothing down the chain and leaves every
        ' dependent table unfiltered.
        Dim reportWhere = CreateReportWhereCondition(mode, selection)
        Dim reportKeyWhere = CreateReportKeyWhereCondition(reportWhere)
        Dim parameterKeyWhere = CreateParameterKeyWhereCondition(reportKeyWhere)
        Dim parameterDetailKeyWhere = CreateParameterDetailKeyWhereCondition(parameterKeyWhere)

        ' tblASParameterTypes is never filtered. tblASReportTree is filtered on its own rule
        ' rather than on the report keys.
        Return New List(Of TableInfo) From {
            New TableInfo("tblASParamDetSelection", parameterDetailKeyWhere),
            New TableInfo("tblASParameterDetails", parameterKeyWhere),
            New TableInfo("tblASParameters", reportKeyWhere),
            New TableInfo("tblASParameterTypes"),
            New TableInfo("tblASReports", reportWhere),
            New TableInfo("tblASReportSorts", reportKeyWhere),
            New TableInfo("tblASReportTree", CreateReportTreeWhereCondition(mode, selection)),
            New TableInfo("tblASTables", reportKeyWhere),
            New TableInfo("tblASTextVars", reportKeyWhere),
            New TableInfo("tblASViews", reportKeyWhere)}
    End Function

    ''' <summary>
    ''' Liefert die Import-Tabellen für einen Exportmodus mit Standardladeverhalten.
    ''' </summary>
    Public Shared Function CreateImportTables(ByVal mode As ExportMode) As IReadOnlyList(Of TableInfo)
        ' InsertOnly is not Overwrite, so this overload always returns the unfiltered report
        ' tables for report modes.
        Return CreateImportTables(mode, Ixtelix.DBExpImp.Api.LoadType.InsertOnly)
    End Function

    ''' <summary>
    ''' Liefert die Import-Tabellen für einen Exportmodus und berücksichtigt bei Report-Modi,
    ''' ob der UI-Importmodus Reportdaten vor dem Laden löscht oder nur einfügt bzw. überspringt.
    ''' Beim Löschen muss der Dump auch reportnahe Datensätze löschen, die dem Dump-Filter
    ''' aufgrund ihres aktuellen Werts nicht mehr entsprechen, beim Pflegen dagegen dürfen
    ''' nur geänderte oder neue Datensätze angefasst werden, sonst kollidieren Trigger,
    ''' z. B. bei <c>tblASReportTree</c> mit noch vorhandenen Kindknoten.
    ''' </summary>
    Public Shared Function CreateImportTables(ByVal mode As ExportMode, ByVal loadType As Ixtelix.DBExpImp.Api.LoadType) As IReadOnlyList(Of TableInfo)
        ValidateMode(mode)

        If mode = ExportMode.Variables Then
            Return New List(Of TableInfo) From {New TableInfo("tblASParameterTypes")}
        ElseIf loadType <> Ixtelix.DBExpImp.Api.LoadType.Overwrite Then
            Return CreateUnfilteredReportTables()
        End If

        Select Case mode
            Case ExportMode.AllReports
                Return CreateUnfilteredReportTables()
            Case ExportMode.StandardReports
                ' Reuses the export filters without a selection, so only the SystemReport and
                ' NodeSecurity subset of the dump is applied.
                Return CreateTables(ExportMode.StandardReports)
            Case ExportMode.UserReports
                Return CreateTables(ExportMode.UserReports)
            Case ExportMode.ReportGroup, ExportMode.SingleReport
                ' No key selection exists on import, and CreateTables would throw for these modes
                ' without one.
                Return CreateUnfilteredReportTables()
            Case Else
                ' Every defined mode is handled above, so this is reached only if ExportMode gains
                ' a member without a case here.
                Throw New ArgumentOutOfRangeException(NameOf(mode), mode, "Unbekannter ReportServer-Exportmodus.")
        End Select
    End Function

    ''' <summary>
    ''' Prüft, ob die Tabellenliste den hierarchischen ReportServer-Baum enthält.
    ''' </summary>
    Public Shared Function ContainsReportTrees(ByVal tables As IEnumerable(Of TableInfo)) As Boolean
        ' A null list, null entries and any letter case of the table name are tolerated.
        If tables Is Nothing Then Return False

        Return tables.Any(Function(table) table IsNot Nothing AndAlso String.Equals(table.TableName, "tblASReportTree", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Prüft, ob die Tabellenliste Reportdatensätze enthält.
    ''' </summary>
    Public Shared Function ContainsReports(ByVal tables As IEnumerable(Of TableInfo)) As Boolean
        If tables Is Nothing Then Return False

        Return tables.Any(Function(table) table IsNot Nothing AndAlso String.Equals(table.TableName, "tblASReports", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' Prüft, ob der übergebene Wert ein gültiger Exportmodus ist.
    ''' </summary>
    Public Shared Sub ValidateMode(ByVal mode As ExportMode)
        If Not [Enum].IsDefined(GetType(ExportMode), mode) Then
            Throw New ArgumentOutOfRangeException(NameOf(mode), mode, "Unbekannter ReportServer-Exportmodus.")
        End If
    End Sub

    ''' <summary>
    ''' Erzeugt das WHERE-Fragment für tblASReports.
    ''' </summary>
    Private Shared Function CreateReportWhereCondition(ByVal mode As ExportMode, ByVal selection As ExportSelection) As String
        Select Case mode
            Case ExportMode.AllReports
                Return Nothing
            Case ExportMode.StandardReports
                Return $"{"SystemReport"} = 1"
            Case ExportMode.UserReports
                Return $"{"SystemReport"} = 0"
            Case ExportMode.SingleReport
                ' Count is checked before duplicates are removed, so a list holding the same key
                ' twice is also rejected.
                If selection Is Nothing OrElse selection.ReportKeys.Count <> 1 Then
                    Throw New InvalidOperationException("Für den Einzelreport-Export muss genau ein Report-Schlüssel vorbereitet sein.")
                End If

                Return CreateInCondition("Key", selection.ReportKeys)
            Case ExportMode.ReportGroup
                ' A group export needs tree keys, report keys or both.
                If selection Is Nothing OrElse (Not selection.HasReportTreeKeys() AndAlso Not selection.HasReportKeys()) Then
                    Throw New InvalidOperationException("Für den Gruppenexport muss der ReportServer die Gruppen- oder Report-Schlüssel vorbereiten.")
                End If

                Dim conditions As New List(Of String)()
                If selection.HasReportTreeKeys() Then
                    conditions.Add(CreateInCondition("ReportTreeKey", selection.ReportTreeKeys))
                End If

                If selection.HasReportKeys() Then conditions.Add(CreateInCondition("Key", selection.ReportKeys))

                ' A report matches if it lies in a selected group or is selected itself, e.g.
                ' "ReportTreeKey IN ('…') OR [Key] IN ('…')". The whole string becomes the WHERE
                ' clause of the subqueries.
                Return String.Join(" OR ", conditions)
            Case Else
                Throw New ArgumentOutOfRangeException(NameOf(mode), mode, "Unbekannter ReportServer-Exportmodus.")
        End Select
    End Function

    ''' <summary>
    ''' Liefert die reportnahen Tabellen ohne Filter.
    ''' </summary>
    Private Shared Function CreateUnfilteredReportTables() As IReadOnlyList(Of TableInfo)
        Return New List(Of TableInfo) From {
            New TableInfo("tblASParamDetSelection"),
            New TableInfo("tblASParameterDetails"),
            New TableInfo("tblASParameters"),
            New TableInfo("tblASParameterTypes"),
            New TableInfo("tblASReports"),
            New TableInfo("tblASReportSorts"),
            New TableInfo("tblASReportTree"),
            New TableInfo("tblASTables"),
            New TableInfo("tblASTextVars"),
            New TableInfo("tblASViews")}
    End Function

    ''' <summary>
    ''' Erzeugt das WHERE-Fragment für den aktiven ReportServer-Baum.
    ''' </summary>
    Private Shared Function CreateReportTreeWhereCondition(ByVal mode As ExportMode, ByVal selection As ExportSelection) As String
        Select Case mode
            Case ExportMode.StandardReports
                ' The tree is filtered by NodeSecurity, not by report keys, so groups with no
                ' matching reports are still exported.
                Return CreateNodeSecurityCondition(1)
            Case ExportMode.UserReports
                Return CreateNodeSecurityCondition(2)
            Case ExportMode.ReportGroup
                ' With only report keys selected, the whole tree is exported.
                If selection Is Nothing OrElse Not selection.HasReportTreeKeys() Then Return Nothing

                ' Matches the selected nodes' own Key. Child groups are included only if their
                ' keys are in the selection.
                Return CreateInCondition("Key", selection.ReportTreeKeys)
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Erzeugt die ReportServer-eigene Knotensicherheitsbedingung.
    ''' </summary>
    Private Shared Function CreateNodeSecurityCondition(ByVal nodeSecurity As Integer) As String
        Return $"{"NodeSecurity"} = {nodeSecurity}"
    End Function

    ''' <summary>
    ''' Erzeugt die Unterabfrage für die reportabhängigen Tabellen.
    ''' </summary>
    Private Shared Function CreateReportKeyWhereCondition(ByVal reportWhere As String) As String
        ' An empty report filter means no dependent filter either.
        If String.IsNullOrWhiteSpace(reportWhere) Then Return Nothing

        ' Only Key is bracketed. ReportKey, ParamKey and ParamDetKey go into the SQL as written.
        Return $"{"ReportKey"} IN (SELECT {QuoteColumnName("Key")} FROM {"tblASReports"} WHERE {reportWhere})"
    End Function

    Private Shared Function CreateParameterKeyWhereCondition(ByVal reportKeyWhere As String) As String
        If String.IsNullOrWhiteSpace(reportKeyWhere) Then Return Nothing

        Return $"{"ParamKey"} IN (SELECT {QuoteColumnName("Key")} FROM {"tblASParameters"} WHERE {reportKeyWhere})"
    End Function

    Private Shared Function CreateParameterDetailKeyWhereCondition(ByVal parameterKeyWhere As String) As String
        If String.IsNullOrWhiteSpace(parameterKeyWhere) Then Return Nothing

        Return $"{"ParamDetKey"} IN (SELECT {QuoteColumnName("Key")} FROM {"tblASParameterDetails"} WHERE {parameterKeyWhere})"
    End Function

    ''' <summary>
    ''' Erzeugt eine IN-Bedingung aus den ausgewählten Schlüsseln.
    ''' </summary>
    Private Shared Function CreateInCondition(ByVal columnName As String, ByVal keys As IEnumerable(Of Guid)) As String
        ' Duplicates are dropped and each Guid is written quoted in hyphenated 36-character form.
        ' An empty key list throws, because "IN ()" is not valid SQL.
        Dim values = keys.Distinct().Select(Function(key) $"'{key:D}'").ToList()
        If values.Count = 0 Then Throw New InvalidOperationException("Für die ReportServer-Auswahl fehlt mindestens ein Schlüssel.")

        Return $"{QuoteColumnName(columnName)} IN ({String.Join(", ", values)})"
    End Function

    ''' <summary>
    ''' Maskiert den Spaltennamen Key als reserviertes Wort.
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal columnName As String) As String
        ' Other names pass through unchanged, so callers may pass only names that need no quoting.
        If String.Equals(columnName, "Key", StringComparison.OrdinalIgnoreCase) Then Return $"[{columnName}]"

        Return columnName
    End Function
End Class
