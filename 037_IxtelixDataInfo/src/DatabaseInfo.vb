' Reads a database's schema (tables, views, columns, foreign, primary and unique keys, constraints
' and extended properties) and answers lookups over it. Each list lives in a private field that
' stays Nothing until its property is first read, or until Init runs with ForceInit set. The
' property then calls a private loader that opens its own connection, runs either a GetSchema
' collection or a provider-specific query fetched from ResMngr under a DBAppType prefix, and turns
' the rows into read-only collections. The public helpers such as ExistsTable, GetForeignKeys or
' GetColumn run no queries of their own: they read the cached collections through the properties,
' loading them on first use, and filter them case-insensitively. Tables and Views are derived from
' ShemaTables and ShemaViews, so the name lists hold whatever those two loaders kept. Type mapping
' goes through the DataTypes schema table read once in Init, and through DataTypeConversion.
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports Ixtelix.Core
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info.DatabaseInfoExtensions

''' <summary>
''' Stellt verschiedene Informationen zur Datenbank zur Verfügung.
''' </summary>
Public NotInheritable Class DatabaseInfo
    Inherits DBInfoBase

#Region " Member variables "

    ''' <summary>
    ''' Result of GetSchema("DataTypes") on the base connection, read once in Init;
    ''' GetProviderDbType and GetProviderDotNetType search it by TypeName and fall back to defaults
    ''' when it is Nothing.
    ''' </summary>
    Private _dataTypes As DataTable
    ''' <summary>
    ''' For each cached list below, Nothing means not loaded yet; a loaded list that turned out
    ''' empty is an empty collection, not Nothing, so the database is not asked again on the next
    ''' read.
    ''' </summary>
    Private _ShemaTables As ReadOnlyCollection(Of ShemaTable)
    Private _ShemaViews As ReadOnlyCollection(Of ShemaView)
    Private _Tables As ReadOnlyCollection(Of String)
    Private _Views As ReadOnlyCollection(Of String)
    ''' <summary>
    ''' Friend, unlike its neighbours, so other code in the assembly can read or replace the cached
    ''' foreign keys directly without going through ForeignKeys; setting it to Nothing makes the
    ''' next ForeignKeys read query again.
    ''' </summary>
    Friend _ForeignKeys As ReadOnlyCollection(Of ForeignKey)
    Private _PrimaryKeys As ReadOnlyCollection(Of PrimaryKey)
    Private _UniqueKeys As ReadOnlyCollection(Of UniqueKey)
    Private _Constraints As ReadOnlyCollection(Of Constraint)
    Private _AllColumns As ReadOnlyCollection(Of ShemaColumn)
    Private _ExtendedProperties As ReadOnlyCollection(Of ExtendedProperty)

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The base constructor runs with the same arguments before either check below, so anything it
    ''' does with provider and connectionString has already happened by the time these exceptions
    ''' are thrown.
    ''' </summary>
    Public Sub New(ByVal provider As ProviderName, ByVal connectionString As String, Optional ByVal forceInitLists As Boolean = False, Optional ByVal keepOpenConnection As Boolean = False)
        MyBase.New(provider, connectionString, forceInitLists, keepOpenConnection)
        ' Only a ProviderName of 0 is refused; any other numeric value passes this check, whether
        ' or not the enum defines it.
        If provider = 0 Then
            Throw New ArgumentException("Es muss ein Provider angegeben werden.", NameOf(provider))
        End If
        ' Empty or whitespace-only strings also raise ArgumentNullException here, not only
        ' Nothing.
        If String.IsNullOrWhiteSpace(connectionString) Then
            Throw New ArgumentNullException(NameOf(connectionString))
        End If
    End Sub

    ''' <summary>
    ''' Same order as the string overload: base constructor first with the caller's DbConnection,
    ''' then the provider and null checks.
    ''' </summary>
    Public Sub New(ByVal provider As ProviderName, ByVal connection As DbConnection, Optional ByVal forceInitLists As Boolean = False, Optional ByVal keepOpenConnection As Boolean = False)
        MyBase.New(provider, connection, forceInitLists, keepOpenConnection)
        If provider = 0 Then
            Throw New ArgumentException("Es muss ein Provider angegeben werden.", NameOf(provider))
        End If
        If connection Is Nothing Then
            Throw New ArgumentNullException(NameOf(connection))
        End If
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Gibt eine Liste der Schema Tabellen zurück.
    ''' </summary>
    ''' <returns>Liste als ReadOnlyCollection(Of ShemaTable)</returns>
    Public ReadOnly Property ShemaTables As ReadOnlyCollection(Of ShemaTable)
        Get
            ' Loaded on first read by GetShemaTables, which opens its own connection; later reads
            ' return the same instance until Dispose clears the field.
            If _ShemaTables Is Nothing Then
                _ShemaTables = GetShemaTables()
            End If
            Return _ShemaTables
        End Get
    End Property

    ''' <summary>
    ''' Names only; GetTables reads the ShemaTables property, so the first read here may trigger the
    ''' ShemaTables query as well.
    ''' </summary>
    Public ReadOnly Property Tables As ReadOnlyCollection(Of String)
        Get
            If _Tables Is Nothing Then
                _Tables = GetTables()
            End If
            Return _Tables
        End Get
    End Property

    ''' <summary>
    ''' Gibt eine Liste der Schema Views zurück.
    ''' </summary>
    ''' <returns>Liste als ReadOnlyCollection(Of ShemaView)</returns>
    Public ReadOnly Property ShemaViews As ReadOnlyCollection(Of ShemaView)
        Get
            ' ExistsView with resetViewList = True is the only member here that sets this field
            ' back to Nothing to force a reload.
            If _ShemaViews Is Nothing Then
                _ShemaViews = GetShemaViews()
            End If
            Return _ShemaViews
        End Get
    End Property

    ''' <summary>
    ''' Derived from ShemaViews through GetViews, so its first read may load ShemaViews too.
    ''' </summary>
    Public ReadOnly Property Views As ReadOnlyCollection(Of String)
        Get
            If _Views Is Nothing Then
                _Views = GetViews()
            End If
            Return _Views
        End Get
    End Property

    ''' <summary>
    ''' Holds every foreign-key row of the database; all table-specific foreign-key and relation
    ''' lookups filter this one list rather than querying per table.
    ''' </summary>
    Public ReadOnly Property ForeignKeys As ReadOnlyCollection(Of ForeignKey)
        Get
            If _ForeignKeys Is Nothing Then
                _ForeignKeys = GetForeignKeys()
            End If
            Return _ForeignKeys
        End Get
    End Property

    ''' <summary>
    ''' FillPkList adds one entry per row of the query result, and the ExistsPrimaryKey scan groups
    ''' entries by Name, so a key with several columns appears as several entries sharing one Name.
    ''' </summary>
    Public ReadOnly Property PrimaryKeys As ReadOnlyCollection(Of PrimaryKey)
        Get
            If _PrimaryKeys Is Nothing Then
                _PrimaryKeys = GetPrimaryKeys()
            End If
            Return _PrimaryKeys
        End Get
    End Property

    ''' <summary>
    ''' Same shape as PrimaryKeys: one entry per row, and the ExistsUniqueKey scan groups entries by
    ''' Name.
    ''' </summary>
    Public ReadOnly Property UniqueKeys As ReadOnlyCollection(Of UniqueKey)
        Get
            If _UniqueKeys Is Nothing Then
                _UniqueKeys = GetUniqueKeys()
            End If
            Return _UniqueKeys
        End Get
    End Property

    ''' <summary>
    ''' All constraints of the database; GetConstraints(tableName) filters this list by TableName.
    ''' </summary>
    Public ReadOnly Property Constraints As ReadOnlyCollection(Of Constraint)
        Get
            If _Constraints Is Nothing Then
                _Constraints = GetConstraints()
            End If
            Return _Constraints
        End Get
    End Property

    ''' <summary>
    ''' All columns of all tables from one query; GetColumns, HasIdentityColumn,
    ''' GetColumnsWithBinaryData and GetColumn all filter this list.
    ''' </summary>
    Public ReadOnly Property AllColumns As ReadOnlyCollection(Of ShemaColumn)
        Get
            If _AllColumns Is Nothing Then
                _AllColumns = GetAllColumns()
            End If
            Return _AllColumns
        End Get
    End Property

    ''' <summary>
    ''' Loaded like the other lists; nothing else shown here filters it.
    ''' </summary>
    Public ReadOnly Property ExtendedProperties As ReadOnlyCollection(Of ExtendedProperty)
        Get
            If _ExtendedProperties Is Nothing Then
                _ExtendedProperties = GetExtendedProperties()
            End If
            Return _ExtendedProperties
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Grundinitialisierung
    ''' </summary>
    ''' <param name="keepOpenConnection">Bleibt die Verbindung offen?</param>
    Protected Overrides Sub Init(Optional ByVal keepOpenConnection As Boolean = False)
        ' Passes True to the base regardless of the argument, so the connection stays available
        ' while GetDataTypes and the optional eager loads below run; whether it is closed is
        ' decided only at the end of this method.
        MyBase.Init(True)

        ' Read before the lists so that the type lookups work even when ForceInit is False and
        ' every list stays lazy.
        _dataTypes = GetDataTypes()

        ' When ForceInit is False, nothing else is loaded here, and each list is fetched on its
        ' first property read instead.
        If ForceInit = True Then

            ' Die wichtigsten Listen initialisieren ...
            _ShemaTables = GetShemaTables()
            ' _ShemaTables is assigned just above, so GetTables, which reads Me.ShemaTables,
            ' reuses it instead of querying a second time; Views after ShemaViews works the same
            ' way. Every loader that queries opens a connection of its own from Provider and
            ' ConnectionString, not the base Connection.
            _Tables = GetTables()
            _ShemaViews = GetShemaViews()
            _Views = GetViews()
            _AllColumns = GetAllColumns()

            ' The key, constraint and property lists do not depend on each other, so their order
            ' here does not matter; an InvalidOperationException from any Fill method propagates
            ' out of Init before the connection handling below runs.
            _ForeignKeys = GetForeignKeys()
            _Constraints = GetConstraints()
            _PrimaryKeys = GetPrimaryKeys()
            _UniqueKeys = GetUniqueKeys()
            _ExtendedProperties = GetExtendedProperties()
        End If

        ' The base connection is closed only when the caller did not ask to keep it; the caller's
        ' flag is stored afterwards in the base's KeepOpenConnection property.
        If keepOpenConnection = False Then
            ' Verbindung schließen ...
            CloseConnection()
        End If
        Me.KeepOpenConnection = keepOpenConnection
    End Sub

#Region " Tables "

    ''' <summary>
    ''' Prüft auf die Existenz der Table
    ''' </summary>
    ''' <param name="tableName">Der Name der Table</param>
    ''' <returns>True wenn vorhanden</returns>
    Public Function ExistsTable(ByVal tableName As String) As Boolean
        ' Blank names return False instead of throwing, unlike GetColumns and the other Get
        ' lookups.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If

        ' Reading Tables loads ShemaTables on the first call, so this check can reach the
        ' database.
        If Me.Tables.Count = 0 Then
            Return False
        End If

        ' Current-culture, ignore-case comparison, e.g. "orders" matches a cached "Orders"; one
        ' match is enough.
        If Me.Tables.Where(Function(itm) String.Equals(itm, tableName, StringComparison.CurrentCultureIgnoreCase)).Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gibt an, ob die Tabelle mindestens eine Spalte mit einem
    ''' binären Datentyp enthält
    ''' </summary>
    ''' <param name="tableName">Name der Tabelle</param>
    ''' <returns>True wenn es eine oder mehrere Spalten mit binärem
    ''' Inhalt gibt, anderfalls False</returns>
    Public Function TableHasBinaryData(ByVal tableName As String) As Boolean
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If Me.Tables.Count = 0 Then
            Return False
        End If
        ' ExistsTable repeats the blank and empty-list checks; once it passes, the name is
        ' non-blank, so GetColumnsWithBinaryData below cannot throw its ArgumentNullException.
        If ExistsTable(tableName) = False Then
            Return False
        End If

        ' True as soon as at least one column of the table carries one of the binary type names
        ' that GetColumnsWithBinaryData recognises.
        Dim columns As ReadOnlyCollection(Of ShemaColumn) = GetColumnsWithBinaryData(tableName)
        Return (columns.Count > 0)
    End Function

    ''' <summary>
    ''' Builds a fresh connection from Provider and ConnectionString, separate from the base
    ''' Connection, and disposes it when the Using block ends.
    ''' </summary>
    Private Function GetShemaTables() As ReadOnlyCollection(Of ShemaTable)
        Dim liste As New List(Of ShemaTable)

        Using connection As DbConnection = CreateDbConnection(Me.Provider, Me.ConnectionString)
            connection.Open()
            ' Rows are read by position (0 catalog, 1 schema, 2 name, 3 type); the
            ' INFORMATION_SCHEMA fallback in ReadSchema selects its columns in this same order, so
            ' both paths fit.
            Dim data As DataTable = ReadSchema(connection, "Tables")
            For Each row As DataRow In data.Rows
                ' Only rows that IsUserTable accepts are kept; duplicates are dropped according to
                ' ShemaTable's own equality, and the list keeps the order in which rows were first
                ' seen.
                If IsUserTable(row) = True Then
                    ' A DBNull catalog becomes an empty string through ToString, while Schema and
                    ' Name receive the raw cell values.
                    Dim item As New ShemaTable(Me.DBAppType) With {.Catalog = row(0).ToString, .Schema = row(1), .Name = row(2)}
                    If liste.Contains(item) = False Then
                        liste.Add(item)
                    End If
                End If
            Next
        End Using

        Return New ReadOnlyCollection(Of ShemaTable)(liste)
    End Function

    ''' <summary>
    ''' Returns False for a Nothing row; every other row is kept unless one of the name or type
    ''' tests below matches.
    ''' </summary>
    Private Shared Function IsUserTable(ByVal row As DataRow) As Boolean
        If row Is Nothing Then
            Return False
        End If

        ' The local named catalog holds column 1, which GetShemaTables stores as Schema;
        ' Convert.ToString turns DBNull into an empty string, so missing cells fail every
        ' comparison below and the row is kept.
        Dim catalog As String = Convert.ToString(row(1))
        Dim tableName As String = Convert.ToString(row(2))
        Dim tableType As String = Convert.ToString(row(3))

        If String.Equals(catalog, "SYS", StringComparison.OrdinalIgnoreCase) = True Then
            ' Anywhere SYS Table
            Return False
        End If
        If String.Equals(catalog, "INFORMATION_SCHEMA", StringComparison.OrdinalIgnoreCase) = True Then
            ' SqlServer interne tables und views
            Return False
        End If
        ' SYSTEM TABLE, SYSTEM VIEW and VIEW rows are all excluded, so views never enter
        ' ShemaTables; e.g. the row ("db", "dbo", "Orders", "BASE TABLE") passes every test and is
        ' kept.
        If String.Equals(tableType, "SYSTEM TABLE", StringComparison.OrdinalIgnoreCase) = True Then
            ' Anywhere SYSTEM TABLE
            Return False
        End If
        If String.Equals(tableType, "SYSTEM VIEW", StringComparison.OrdinalIgnoreCase) = True Then
            Return False
        End If
        If String.Equals(tableType, "VIEW", StringComparison.OrdinalIgnoreCase) = True Then
            Return False
        End If
        ' sysdiagrams is excluded by its name alone, whatever its schema or type.
        If String.Equals(tableName, "sysdiagrams", StringComparison.OrdinalIgnoreCase) = True Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The names come from the ToTableNameArray extension over the cached ShemaTables and are
    ''' copied into a new list, so the result is a separate collection from ShemaTables.
    ''' </summary>
    Private Function GetTables() As ReadOnlyCollection(Of String)
        Dim liste As New List(Of String)
        If Me.ShemaTables.Count = 0 Then
            Return New ReadOnlyCollection(Of String)(liste)
        End If

        liste.AddRange(Me.ShemaTables.ToTableNameArray)
        Return New ReadOnlyCollection(Of String)(liste)
    End Function

#End Region

#Region " Views "

    ''' <summary>
    ''' Prüft auf die Existenz der View
    ''' </summary>
    ''' <param name="viewName">Der Name der View</param>
    ''' <returns>True wenn vorhanden</returns>
    ''' <param name="resetViewList">
    ''' Wenn True, dann wird erst die Views-Liste zurückgesetzt
    ''' und neu aus der Datenbank geladen, bevor die Existenz 
    ''' einer View geprüft wird
    ''' </param>
    Public Function ExistsView(ByVal viewName As String, Optional ByVal resetViewList As Boolean = False) As Boolean
        ' Blank names return False before any reset or load happens.
        If String.IsNullOrWhiteSpace(viewName) Then
            Return False
        End If

        ' Both fields must be cleared: clearing only _Views would rebuild the names from the old
        ' _ShemaViews, and clearing only _ShemaViews would leave the old names cached in _Views.
        If resetViewList = True Then
            ' Es soll gleich die Loadhydra-Liste der Views zurückgesetzt werden. Dann
            ' wird damit auch die Schema-Infolist (ShemaViews) zurückgesetzt und bei 
            ' Zugriff auf sie wird sie sich von neun erzeugen:
            _ShemaViews = Nothing
            _Views = Nothing
        End If

        If Me.Views.Count = 0 Then
            Return False
        End If

        ' Same ignore-case, current-culture comparison as ExistsTable.
        If Me.Views.Where(Function(itm) String.Equals(itm, viewName, StringComparison.CurrentCultureIgnoreCase)).Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Same connection handling as GetShemaTables, but reads the Views collection and does not use
    ''' IsUserTable.
    ''' </summary>
    Private Function GetShemaViews() As ReadOnlyCollection(Of ShemaView)
        Dim liste As New List(Of ShemaView)

        Using connection As DbConnection = CreateDbConnection(Me.Provider, Me.ConnectionString)
            connection.Open()
            Dim data As DataTable = ReadSchema(connection, "Views")
            For Each row As DataRow In data.Rows
                ' The only exclusions are a column 1 equal to SYS and a column 3 equal to SYSTEM
                ' TABLE, compared after upper-casing; DBNull cells become empty strings and pass
                ' both tests.
                If Convert.ToString(row(1)).ToUpperInvariant <> "SYS" AndAlso Convert.ToString(row(3)).ToUpperInvariant <> "SYSTEM TABLE" Then
                    ' Same positional mapping as for tables: 0 catalog, 1 schema, 2 name.
                    Dim item As New ShemaView(Me.DBAppType) With {.Catalog = row(0).ToString, .Schema = row(1), .Name = row(2)}
                    If liste.Contains(item) = False Then
                        liste.Add(item)
                    End If
                End If
            Next
        End Using

        Return New ReadOnlyCollection(Of ShemaView)(liste)
    End Function

    Private Function GetViews() As ReadOnlyCollection(Of String)
        Dim liste As New List(Of String)
        If Me.ShemaViews.Count = 0 Then
            Return New ReadOnlyCollection(Of String)(liste)
        End If

        liste.AddRange(Me.ShemaViews.ToViewNameArray)
        Return New ReadOnlyCollection(Of String)(liste)
    End Function

#End Region

#Region " ForeignKeys "

    ''' <summary>
    ''' Gibt eine Liste der, mit einer der übergebenen Tables verknüpften, Fremdschlüssel(-Relationen) zurück.
    ''' </summary>
    ''' <param name="tableNames">Ein Array von Tabellennamen.</param>
    ''' <returns>Eine Liste, vom Typ ReadOnlyCollection(Of ForeignKey).</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn das Array ist Nothing ist.</exception>
    ''' <remarks>Wenn das Array leer (0), oder keine Relationen vorhanden sind, wird eine leere Liste zurückgegeben.</remarks>
    Public Function GetForeignKeys(ByVal tableNames As String()) As ReadOnlyCollection(Of ForeignKey)
        ' Nothing is an error, while an empty array simply yields an empty list, as does a
        ' database without foreign keys.
        If tableNames Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableNames))
        End If
        If tableNames.Length = 0 Then
            Return New ReadOnlyCollection(Of ForeignKey)(New List(Of ForeignKey))
        End If

        If Me.ForeignKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of ForeignKey)(New List(Of ForeignKey))
        End If

        Dim temp As New List(Of ForeignKey)
        ' Each name goes through the single-table overload, so a blank or Nothing entry in the
        ' array throws ArgumentNullException there; a key that links two of the requested tables
        ' is returned by both calls and kept once because of the Contains check.
        For Each tableName As String In tableNames
            For Each itm As ForeignKey In GetForeignKeys(tableName)
                If temp.Contains(itm) = False Then
                    temp.Add(itm)
                End If
            Next
        Next

        ' The result keeps the order of the input names, each block sorted by the single-table
        ' overload; the combined list is not sorted again.
        Return New ReadOnlyCollection(Of ForeignKey)(temp)
    End Function

    ''' <summary>
    ''' Rückgabe der Relationsliste für die angegebenen Tables
    ''' </summary>
    ''' <param name="tableNames">Ein Array von Tabellennamen.</param>
    ''' <returns>Relationsliste als ShemaRelations</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn das Array ist Nothing ist.</exception>
    ''' <remarks>Wenn das Array leer (0), oder keine Relationen vorhanden sind, wird eine leere Liste zurückgegeben.</remarks>
    Public Function GetRelations(ByVal tableNames As String()) As ShemaRelations
        ' Same argument rules as GetForeignKeys(String()): Nothing throws, and an empty array or
        ' an empty key list gives an empty ShemaRelations.
        If tableNames Is Nothing Then
            Throw New ArgumentNullException(NameOf(tableNames))
        End If
        If tableNames.Length = 0 Then
            Return New ShemaRelations()
        End If

        If Me.ForeignKeys.Count = 0 Then
            Return New ShemaRelations()
        End If

        Dim temp As New ShemaRelations
        For Each tableName As String In tableNames
            ' Relations are merged with ShemaRelations' Contains check and then sorted once over
            ' the whole set, unlike GetForeignKeys(String()), which keeps per-table blocks.
            For Each itm As ShemaRelation In GetRelations(tableName)
                If temp.Contains(itm) = False Then
                    temp.Add(itm)
                End If
            Next
        Next
        temp.Sort()

        Return temp
    End Function

    ''' <summary>
    ''' Rückgabe der Relationsliste für die angegebene Table
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Relationsliste als ShemaRelations</returns>
    Public Function GetRelations(ByVal tableName As String) As ShemaRelations
        ' Blank names throw ArgumentNullException through GetForeignKeys; each matching ForeignKey
        ' is passed to ShemaRelations.Add, and the result is sorted.
        Dim data As ReadOnlyCollection(Of ForeignKey) = GetForeignKeys(tableName)

        Dim relations As New ShemaRelations
        For Each itm As ForeignKey In data
            relations.Add(itm)
        Next
        relations.Sort()

        Return relations
    End Function

    ''' <summary>
    ''' Gibt eine Liste der Fremdschlüssel(-Relationen) zurück, die mit einer Table verknüpft sind.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Eine Liste, vom Typ ReadOnlyCollection(Of ForeignKey).</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn der Parameter ist Nothing ist.</exception>
    Friend Function GetForeignKeysParent(ByVal tableName As String) As ReadOnlyCollection(Of ForeignKey)
        ' Matches tableName against FKTableName, i.e. the keys in which this table is the
        ' referencing side, ordered by PKTableName and then PKColumnName.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.ForeignKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of ForeignKey)(New List(Of ForeignKey))
        End If

        Dim temp As List(Of ForeignKey) = Me.ForeignKeys.Where(Function(itm) String.Equals(itm.FKTableName, tableName, StringComparison.CurrentCultureIgnoreCase)).OrderBy(Function(itm) itm.PKTableName).ThenBy(Function(itm) itm.PKColumnName).ToList
        Return New ReadOnlyCollection(Of ForeignKey)(temp)
    End Function

    ''' <summary>
    ''' Mirror of GetForeignKeysParent: matches tableName against PKTableName and so returns the
    ''' keys of tables that reference it, ordered by FKTableName and then FKColumnName.
    ''' </summary>
    Friend Function GetForeignKeysChild(ByVal tableName As String) As ReadOnlyCollection(Of ForeignKey)
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.ForeignKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of ForeignKey)(New List(Of ForeignKey))
        End If

        Dim temp As List(Of ForeignKey) = Me.ForeignKeys.Where(Function(itm) String.Equals(itm.PKTableName, tableName, StringComparison.CurrentCultureIgnoreCase)).OrderBy(Function(itm) itm.FKTableName).ThenBy(Function(itm) itm.FKColumnName).ToList
        Return New ReadOnlyCollection(Of ForeignKey)(temp)
    End Function

    ''' <summary>
    ''' Gibt eine Liste der Fremdschlüssel(-Relationen) zurück, die mit einer Table verknüpft sind.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Eine Liste, vom Typ ReadOnlyCollection(Of ForeignKey).</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn der Parameter ist Nothing ist.</exception>
    Public Function GetForeignKeys(ByVal tableName As String) As ReadOnlyCollection(Of ForeignKey)
        ' Unlike the array overload, a blank name throws rather than being skipped.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.ForeignKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of ForeignKey)(New List(Of ForeignKey))
        End If

        ' Matches either side of the key, and Where yields each cached entry at most once even
        ' when a key references its own table; Distinct then removes entries that ForeignKey's
        ' equality treats as equal, and Sort applies ForeignKey's own ordering.
        Dim itms As List(Of ForeignKey) = Me.ForeignKeys.Where(Function(itm) String.Equals(itm.PKTableName, tableName, StringComparison.CurrentCultureIgnoreCase) OrElse String.Equals(itm.FKTableName, tableName, StringComparison.CurrentCultureIgnoreCase)).Distinct.ToList
        itms.Sort()
        Return New ReadOnlyCollection(Of ForeignKey)(itms)
    End Function

    ''' <summary>
    ''' The SQL text comes from ResMngr under the DBAppType prefix plus _SelectForeignKeys, e.g.
    ''' MSS_SelectForeignKeys for DBAppType.MSSql; for any other type the key is just
    ''' _SelectForeignKeys.
    ''' </summary>
    Private Function GetForeignKeys() As ReadOnlyCollection(Of ForeignKey)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            command.CommandText = ResMngr.Get(GetPrefix() & "_SelectForeignKeys")

            connection.Open()

            ' FillRelList reads the reader to the end into a list before it returns, so the result
            ' no longer depends on the reader or the connection, which are both disposed on the
            ' way out.
            Using reader As DbDataReader = command.ExecuteReader
                Return FillRelList(reader)
            End Using
        End Using
    End Function

    Private Function FillRelList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of ForeignKey)
        Dim liste As New List(Of ForeignKey)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of ForeignKey)(liste)
        End If

        Try
            While reader.Read
                ' Columns 5 and 6 of the result are not read; when any typed getter fails, for
                ' example on a NULL cell, the Catch turns that into one InvalidOperationException,
                ' so a single bad row fails the whole load and no partial list is returned.
                Dim item As New ForeignKey(Me.DBAppType) With {.Name = reader.GetString(0),
                                                               .FKTableName = reader.GetString(1),
                                                               .FKColumnName = reader.GetString(2),
                                                               .PKTableName = reader.GetString(3),
                                                               .PKColumnName = reader.GetString(4),
                                                               .IsDisabled = reader.GetBoolean(7),
                                                               .IsNotTrusted = reader.GetBoolean(8),
                                                               .Sequence = reader.GetSqlInt32(9)}
                liste.Add(item)
            End While
        Catch ex As Exception
            ' The original exception is kept as InnerException, and its message is appended after
            ' a fixed prefix.
            Throw New InvalidOperationException("FillRelList - Fehler beim laden der Relationen:" & vbNewLine & ex.Message, ex)
        End Try

        ' Sorted with ForeignKey's comparison, so the cached order does not depend on the row
        ' order of the query.
        liste.Sort()
        Return New ReadOnlyCollection(Of ForeignKey)(liste)
    End Function

#End Region

#Region " PrimaryKeys "

    ''' <summary>
    ''' Prüft ob ein PrimaryKey für die angegebene Table existiert
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>
    ''' <c>True</c>, wenn ein Primärschlüssel vorhanden ist, anderfalls
    ''' <c>False</c>.
    ''' </returns>
    Public Function ExistsPrimaryKey(ByVal tableName As String) As Boolean
        ' Blank names and a database without primary keys both give False rather than an
        ' exception.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If

        If Me.PrimaryKeys.Count = 0 Then
            Return False
        End If

        ' Ignore-case match on TableName only; any key entry for the table is enough.
        If Me.PrimaryKeys.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Prüft ob ein PrimaryKey für die angegebene Table existiert
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <param name="pkName">Der Name des PrimaryKey.</param>
    ''' <returns>
    ''' <c>True</c>, wenn der Primärschlüssel in der Tabelle 
    ''' existiert, anderfalls <c>False</c>.
    ''' </returns>
    Public Function ExistsPrimaryKey(ByVal tableName As String, ByVal pkName As String) As Boolean
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(pkName) Then
            Return False
        End If

        If Me.PrimaryKeys.Count = 0 Then
            Return False
        End If

        ' Name and table must both match, ignoring case, so a key with the requested name that
        ' sits on another table gives False.
        If Me.PrimaryKeys.Where(Function(itm) String.Equals(itm.Name, pkName, StringComparison.CurrentCultureIgnoreCase) AndAlso String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Prüft ob ein PrimaryKey für die angegebene Table existiert
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <param name="pkCols">Liste der Spaltennamen.</param>
    ''' <param name="pkName">Der Name des Primärschlüssels.</param>
    ''' <returns>
    ''' <c>True</c>, wenn der Primärschlüssel in der Tabelle 
    ''' existiert, anderfalls <c>False</c>.
    ''' </returns>
    Public Function ExistsPrimaryKey(ByVal tableName As String, ByVal pkCols As List(Of String), Optional ByRef pkName As String = Nothing) As Boolean
        ' pkName is ByRef and is written only when True is returned; on False it keeps whatever
        ' value the caller passed in.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If pkCols Is Nothing Then
            Return False
        End If
        If pkCols.Count = 0 Then
            Return False
        End If

        If Me.PrimaryKeys.Count = 0 Then
            Return False
        End If

        ' Entries come in the order FillPkList read them, and the scan below treats consecutive
        ' entries with the same Name as one key, so it depends on the query returning each key's
        ' columns together.
        Dim pks As ReadOnlyCollection(Of PrimaryKey) = GetPrimaryKeys(tableName)
        If pks.Count = 0 Then
            Return False
        End If

        ' Liste Durchlaufen und prüfen ob es einen PK gibt der alle angeforderten Spalten enthält ...
        Dim i As Int32
        ' pkn starts empty, so the first entry always opens a new group; i is 0 at that point and
        ' pkCols has at least one item, so that first name change cannot count as a match.
        Dim pkn As String = ""

        For Each pk As PrimaryKey In pks
            ' On each name change the group just finished is evaluated, with i holding how many of
            ' its columns appear in pkCols. Example: pkCols {Id, Nr} and entries PK_A/Id, PK_A/Nr,
            ' PK_B/Code; at PK_B, i is 2, so pkName becomes PK_A and True is returned.
            If pkn <> pk.Name Then
                If i = pkCols.Count Then
                    '...den Namen zurückgeben ...
                    pkName = pkn
                    Return True
                Else
                    i = 0
                    pkn = pk.Name
                End If
            End If
            ' List.Contains compares exactly, including case, unlike the table-name lookups; a
            ' group that holds all requested columns plus extra ones still reaches i =
            ' pkCols.Count, while a duplicated name in pkCols needs two matching entries.
            If pkCols.Contains(pk.ColumnName) Then
                i += 1
            End If
        Next

        ' Die letzten Elemente prüfen ...
        If i = pkCols.Count Then
            '...den Namen zurückgeben ...
            pkName = pkn
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gibt den Namen des Primärschlüssels an.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Name des PrimaryKey wenn vorhanden, anderfalls Nothing</returns>
    Public Function GetPrimaryKeyName(ByVal tableName As String) As String
        ' Throws on blank names, unlike the ExistsPrimaryKey overloads, which return False.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Dim itms As ReadOnlyCollection(Of PrimaryKey) = GetPrimaryKeys(tableName)
        If itms.Count = 0 Then
            Return Nothing
        End If
        ' All entries of one key share a Name, so the first entry's Name is the key name; if
        ' entries of several keys come back for the table, the one read first wins.
        Return itms.First.Name
    End Function

    ''' <summary>
    ''' Gibt die Spalten des Primärschlüssels an.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Die Spalten des PrimaryKey, wenn nicht vorhanden eine leere Liste</returns>
    Public Function GetPrimaryKeys(ByVal tableName As String) As ReadOnlyCollection(Of PrimaryKey)
        ' The result keeps the cached order and holds one entry per key column, as the group scan
        ' in ExistsPrimaryKey expects.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.PrimaryKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of PrimaryKey)(New List(Of PrimaryKey))
        End If

        Dim itms As List(Of PrimaryKey) = Me.PrimaryKeys.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).ToList
        Return New ReadOnlyCollection(Of PrimaryKey)(itms)
    End Function

    Private Function GetPrimaryKeys() As ReadOnlyCollection(Of PrimaryKey)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            ' Resource key built the same way as for foreign keys, with the suffix
            ' _SelectAllPrimaryKeys.
            command.CommandText = ResMngr.Get(GetPrefix() & "_SelectAllPrimaryKeys")

            connection.Open()

            Using reader As DbDataReader = command.ExecuteReader
                Return FillPkList(reader)
            End Using
        End Using
    End Function

    Private Function FillPkList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of PrimaryKey)
        Dim liste As New List(Of PrimaryKey)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of PrimaryKey)(liste)
        End If

        Try
            While reader.Read
                ' Column 0 of the result is not read; CompositeKey comes from an Int32 column at
                ' position 2.
                Dim item As New PrimaryKey(Me.DBAppType) With {.Name = reader.GetString(1),
                                                               .CompositeKey = reader.GetInt32(2),
                                                               .ColumnName = reader.GetString(3),
                                                               .TableName = reader.GetString(4)}
                liste.Add(item)
            End While
        Catch ex As Exception
            ' Same wrapping as FillRelList: any failure aborts the whole list and keeps the cause
            ' as InnerException.
            Throw New InvalidOperationException("FillPkList - Fehler beim laden der Primary keys:" & vbNewLine & ex.Message, ex)
        End Try

        Return New ReadOnlyCollection(Of PrimaryKey)(liste)
    End Function

#End Region

#Region " UniqueKeys "

    ''' <summary>
    ''' Prüft ob ein UniqueKey für die angegebene Table existiert
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <param name="ukName">Der Name des Eindeutigkeitsschlüssel.</param>
    ''' <returns>
    ''' <c>True</c>, wenn der Eindeutigkeitsschlüssel in der Tabelle existiert, 
    ''' anderfalls <c>False</c>.
    ''' </returns>
    Public Function ExistsUniqueKey(ByVal tableName As String, ByVal ukName As String) As Boolean
        ' Same rules as the two-argument ExistsPrimaryKey: name and table must both match,
        ' ignoring case.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(ukName) Then
            Return False
        End If

        If Me.UniqueKeys.Count = 0 Then
            Return False
        End If

        If Me.UniqueKeys.Where(Function(itm) String.Equals(itm.Name, ukName, StringComparison.CurrentCultureIgnoreCase) AndAlso String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Prüft ob ein UniqueKey für die angegebene Table existiert
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <param name="ukCols">Liste der Spaltennamen.</param>
    ''' <param name="ukName">Der Name des Eindeutigkeitsschlüssel.</param>
    ''' <returns>
    ''' <c>True</c>, wenn der UniqueKey in der Tabelle existiert, 
    ''' anderfalls <c>False</c>.
    ''' </returns>
    Public Function ExistsUniqueKey(ByVal tableName As String, ByVal ukCols As List(Of String), Optional ByRef ukName As String = Nothing) As Boolean
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If ukCols Is Nothing Then
            Return False
        End If
        If ukCols.Count = 0 Then
            Return False
        End If

        If Me.UniqueKeys.Count = 0 Then
            Return False
        End If

        ' The local pks holds unique keys; the scan below works like the primary-key version and
        ' likewise depends on the entries of one key arriving together.
        Dim pks As ReadOnlyCollection(Of UniqueKey) = GetUniqueKeys(tableName)
        If pks.Count = 0 Then
            Return False
        End If

        ' Liste Durchlaufen und prüfen ob es einen UK gibt der alle angeforderten Spalten enthält ...
        Dim i As Int32
        Dim ukn As String = ""

        For Each uk As UniqueKey In pks
            ' Example: ukCols {Email} and the single entry UK_Mail/Email; the loop only opens the
            ' group, the check after the loop sees i = 1, and ukName becomes UK_Mail.
            If ukn <> uk.Name Then
                If i = ukCols.Count Then
                    '...den Namen zurückgeben ...
                    ukName = ukn
                    Return True
                Else
                    i = 0
                    ukn = uk.Name
                End If
            End If
            ' Exact, case-sensitive column comparison, as in the primary-key scan.
            If ukCols.Contains(uk.ColumnName) Then
                i += 1
            End If
        Next

        ' Die letzten Elemente prüfen ...
        If i = ukCols.Count Then
            '...den Namen zurückgeben ...
            ukName = ukn
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gibt den Namen des Eindeutigkeitschlüssels an.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Name des uniqueKey wenn vorhanden, anderfalls Nothing</returns>
    Public Function GetUniqueKeyName(ByVal tableName As String) As String
        ' Returns the Name of the first entry found for the table, or Nothing when the table has
        ' none.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Dim itms As ReadOnlyCollection(Of UniqueKey) = GetUniqueKeys(tableName)
        If itms.Count = 0 Then
            Return Nothing
        End If
        Return itms.First.Name
    End Function

    ''' <summary>
    ''' Gibt die Spalten eines Eindeutigkeitsschlüssels für die angegebene Table zurück
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Als ReadOnlyCollection(Of UniqueKey), wenn nicht vorhanden eine leere Liste</returns>
    Public Function GetUniqueKeys(ByVal tableName As String) As ReadOnlyCollection(Of UniqueKey)
        ' Blank names throw; a table without unique keys yields an empty collection.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.UniqueKeys.Count = 0 Then
            Return New ReadOnlyCollection(Of UniqueKey)(New List(Of UniqueKey))
        End If

        Dim itms As List(Of UniqueKey) = Me.UniqueKeys.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).ToList
        Return New ReadOnlyCollection(Of UniqueKey)(itms)
    End Function

    Private Function GetUniqueKeys() As ReadOnlyCollection(Of UniqueKey)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            ' Resource key suffix _SelectAllUniqueKeys, under the same DBAppType prefix.
            command.CommandText = ResMngr.Get(GetPrefix() & "_SelectAllUniqueKeys")

            connection.Open()

            Using reader As DbDataReader = command.ExecuteReader
                Return FillUkList(reader)
            End Using
        End Using
    End Function

    Private Function FillUkList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of UniqueKey)
        Dim liste As New List(Of UniqueKey)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of UniqueKey)(liste)
        End If

        Try
            While reader.Read
                ' Reads columns 0 to 2 by position: name, table, column.
                Dim item As New UniqueKey(Me.DBAppType) With {.Name = reader.GetString(0),
                                                              .TableName = reader.GetString(1),
                                                              .ColumnName = reader.GetString(2)}
                liste.Add(item)
            End While
        Catch ex As Exception
            Throw New InvalidOperationException("FillUkList - Fehler beim laden der Unique keys:" & vbNewLine & ex.Message, ex)
        End Try

        Return New ReadOnlyCollection(Of UniqueKey)(liste)
    End Function

#End Region

#Region " Constraints "

    ''' <summary>
    ''' Filters the cached constraints by TableName only; the column that each constraint belongs to
    ''' stays in the entry's ColumnName.
    ''' </summary>
    Public Function GetConstraints(ByVal tableName As String) As ReadOnlyCollection(Of Constraint)
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.Constraints.Count = 0 Then
            Return New ReadOnlyCollection(Of Constraint)(New List(Of Constraint))
        End If

        Dim itms As List(Of Constraint) = Me.Constraints.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).ToList
        Return New ReadOnlyCollection(Of Constraint)(itms)
    End Function

    Private Function GetConstraints() As ReadOnlyCollection(Of Constraint)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            ' Resource key suffix _SelectConstraints.
            command.CommandText = ResMngr.Get(GetPrefix() & "_SelectConstraints")

            connection.Open()

            Using reader As DbDataReader = command.ExecuteReader
                Return FillConstraintList(reader)
            End Using
        End Using
    End Function

    Private Function FillConstraintList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of Constraint)
        Dim liste As New List(Of Constraint)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of Constraint)(liste)
        End If

        Try
            While reader.Read
                ' Reads columns 0 to 3 by position, in the order table, column, name, definition.
                Dim item As New Constraint(Me.DBAppType) With {.TableName = reader.GetString(0),
                                                               .ColumnName = reader.GetString(1),
                                                               .Name = reader.GetString(2),
                                                               .Definition = reader.GetSqlString(3)}
                liste.Add(item)
            End While
        Catch ex As Exception
            Throw New InvalidOperationException("FillConstraintsList - Fehler beim laden der Constraints:" & vbNewLine & ex.Message, ex)
        End Try

        Return New ReadOnlyCollection(Of Constraint)(liste)
    End Function

#End Region

#Region " Columns "

    ''' <summary>
    ''' Prüft ob eine Tabelle eine Identity-Spalte hat
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>True wenn Vorhanden, anderfalls False.</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn der Parameter ist Nothing ist.</exception>
    Public Function HasIdentityColumn(ByVal tableName As String) As Boolean
        ' Throws on blank names, yet returns False for a database without columns or for an
        ' unknown table.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.AllColumns.Count = 0 Then
            Return False
        End If

        ' Every column of the table is checked, and one IsIdentity entry is enough for True.
        Dim columns As ReadOnlyCollection(Of ShemaColumn) = GetColumns(tableName)

        If columns.Count = 0 Then
            Return False
        End If

        If columns.Where(Function(itm) itm.IsIdentity = True).Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Gibt die Liste der Spalten einer Table zurück.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Eine Liste, vom Typ ReadOnlyCollection(Of ShemaColumn).</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn der Parameter ist Nothing ist.</exception>
    Public Function GetColumns(ByVal tableName As String) As ReadOnlyCollection(Of ShemaColumn)
        ' Throws on blank names; an unknown table yields an empty collection, not Nothing.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.AllColumns.Count = 0 Then
            Return New ReadOnlyCollection(Of ShemaColumn)(New List(Of ShemaColumn))
        End If

        ' The order follows the row order of the column query; nothing here sorts by ColumnPos.
        Dim columns As List(Of ShemaColumn) = Me.AllColumns.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase)).ToList
        Return New ReadOnlyCollection(Of ShemaColumn)(columns)
    End Function

    ''' <summary>
    ''' Gibt die Liste der Spalten einer Table, des Typs binär, zurück.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <returns>Eine Liste, vom Typ ReadOnlyCollection(Of ShemaColumn).</returns>
    ''' <exception cref="ArgumentNullException">Fehler, wenn der Parameter ist Nothing ist.</exception>
    Public Function GetColumnsWithBinaryData(ByVal tableName As String) As ReadOnlyCollection(Of ShemaColumn)
        ' The blank check runs before the AllColumns load; GetColumns repeats it.
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        If Me.AllColumns.Count = 0 Then
            Return New ReadOnlyCollection(Of ShemaColumn)(New List(Of ShemaColumn))
        End If

        Dim itms As ReadOnlyCollection(Of ShemaColumn) = GetColumns(tableName)
        If itms.Count = 0 Then
            Return New ReadOnlyCollection(Of ShemaColumn)(New List(Of ShemaColumn))
        End If
        ' Matches exactly the four type names BINARY, VARBINARY, IMAGE and LONG BINARY, ignoring
        ' case; any other type name, e.g. "binary varying", is not counted.
        Dim columns As List(Of ShemaColumn) = itms.Where(Function(itm) String.Equals(itm.DataType, "BINARY", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                                         String.Equals(itm.DataType, "VARBINARY", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                                         String.Equals(itm.DataType, "IMAGE", StringComparison.CurrentCultureIgnoreCase) OrElse
                                                                         String.Equals(itm.DataType, "LONG BINARY", StringComparison.CurrentCultureIgnoreCase)).ToList
        Return New ReadOnlyCollection(Of ShemaColumn)(columns)
    End Function

    ''' <summary>
    ''' Gibt eine bestimmte Spaltenbeschreibung als ShemaColumn Objekt zurück.
    ''' </summary>
    ''' <param name="tableName">Der Name der Tabelle.</param>
    ''' <param name="columnName">Der Name der Spalte.</param>
    ''' <returns>Die Spaltenbeschreibung als Objekt vom Typ ShemaColumn.</returns>
    Public Function GetColumn(ByVal tableName As String, ByVal columnName As String) As ShemaColumn
        ' Returns Nothing for blank names, an empty column list or an unknown table, instead of
        ' throwing.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return Nothing
        End If
        If String.IsNullOrWhiteSpace(columnName) Then
            Return Nothing
        End If
        If Me.AllColumns.Count = 0 Then
            Return Nothing
        End If
        ' Only names present in Tables pass, so a name missing from Tables yields Nothing even if
        ' AllColumns holds entries under that name.
        If ExistsTable(tableName) = False Then
            Return Nothing
        End If

        ' The actual table and column match is done by the Find helper on the column collection.
        Return Me.AllColumns.Find(tableName, columnName)
    End Function

    ''' <summary>
    ''' Gibt an, ob die Tabelle die angegebene Spalte enthält
    ''' </summary>
    ''' <param name="tableName">Name der Tabelle</param>
    ''' <param name="columnName">Name der Spalte</param>
    ''' <returns>True wenn Spalte existiert, anderfalls False</returns>
    Public Function ExistsColumn(ByVal tableName As String, ByVal columnName As String) As Boolean
        ' ExistsTable runs here and again inside GetColumn; the result is just whether GetColumn
        ' found an entry.
        If String.IsNullOrWhiteSpace(tableName) Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(columnName) Then
            Return False
        End If
        If ExistsTable(tableName) = False Then
            Return False
        End If

        If GetColumn(tableName, columnName) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function GetAllColumns() As ReadOnlyCollection(Of ShemaColumn)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            ' Resource key suffix _InfoShemaColumns.
            command.CommandText = ResMngr.Get(GetPrefix() & "_InfoShemaColumns")

            connection.Open()

            Using reader As DbDataReader = command.ExecuteReader
                Return FillColumnList(reader)
            End Using
        End Using
    End Function

    Private Function FillColumnList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of ShemaColumn)
        Dim liste As New List(Of ShemaColumn)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of ShemaColumn)(liste)
        End If

        Try
            While reader.Read
                ' Reads the result by position: 0 catalog, 1 schema, 2 table, 3 column, 4
                ' position, 5 default, 6 nullable text, 7 type, 8 max length, 9 scale, 10 identity
                ' flag.
                Dim item As New ShemaColumn(Me.DBAppType) With {.Catalog = reader.GetString(0),
                                                                .Schema = reader.GetString(1),
                                                                .TableName = reader.GetString(2),
                                                                .ColumnName = reader.GetString(3),
                                                                .ColumnPos = reader.GetSqlInt32(4),
                                                                .ColumnDefault = reader.GetSqlString(5)}

                ' Any text other than YES, ignoring case, such as NO, makes the column
                ' non-nullable.
                If String.Equals(reader.GetString(6), "YES", StringComparison.CurrentCultureIgnoreCase) Then
                    item.IsNullable = True
                Else
                    item.IsNullable = False
                End If

                item.DataType = reader.GetString(7)
                item.MaxLength = reader.GetSqlInt32(8)

                ' Der Anywhere Driver/Provider gibt bei nchar, nvarchar und varchar -1 zurück, als max. 
                ' Länge wenn die max. Größe von 32767 für den Datentypen angegeben wurde. Deshalb wird 
                ' hier bei dieser Konstelation die Länge fest auf -1 gesetzt ...
                If Me.DBAppType = DBAppType.Anywhere AndAlso item.MaxLength = 32767 Then
                    item.MaxLength = -1
                End If

                ' Only DBAppType.Anywhere is remapped: for DBAppType.MSSql a reported 32767 stays
                ' 32767, and a -1 from either type passes through unchanged.
                item.Scale = reader.GetSqlInt32(9)
                ' Read with GetBoolean, so the query has to deliver a boolean-compatible value at
                ' position 10.
                item.IsIdentity = reader.GetBoolean(10)

                liste.Add(item)
            End While
        Catch ex As Exception
            ' Any failing row aborts the whole column list, with the cause kept as InnerException.
            Throw New InvalidOperationException("FillShemaList - Fehler beim laden der Columns:" & vbNewLine & ex.Message, ex)
        End Try

        Return New ReadOnlyCollection(Of ShemaColumn)(liste)
    End Function

#End Region

#Region " ExtendedProperties "

    Private Function GetExtendedProperties() As ReadOnlyCollection(Of ExtendedProperty)
        Using connection As DbConnection = CreateDbConnection(Provider, ConnectionString)
            Dim command As DbCommand = CreateDbCommand(Provider, connection, 60)
            command.CommandType = CommandType.Text
            ' Resource key suffix _ExtendedPropertiesList.
            command.CommandText = ResMngr.Get(GetPrefix() & "_ExtendedPropertiesList")

            connection.Open()

            Using reader As DbDataReader = command.ExecuteReader
                Return FillPropList(reader)
            End Using
        End Using
    End Function

    Private Function FillPropList(ByVal reader As DbDataReader) As ReadOnlyCollection(Of ExtendedProperty)

        Dim liste As New List(Of ExtendedProperty)

        If reader Is Nothing Then
            Return New ReadOnlyCollection(Of ExtendedProperty)(liste)
        End If

        Try
            While reader.Read
                ' Reads columns 0 to 4 by position: schema, object, column, property name and
                ' value.
                Dim item As New ExtendedProperty(Me.DBAppType) With {.Schema = reader.GetString(0),
                                                                     .ObjectName = reader.GetString(1),
                                                                     .ColumnName = reader.GetString(2),
                                                                     .Name = reader.GetString(3),
                                                                     .Value = reader.GetSqlString(4)}
                liste.Add(item)
            End While
        Catch ex As Exception
            Throw New InvalidOperationException("FillPropList - Fehler beim laden der Extended Properties:" & vbNewLine & ex.Message, ex)
        End Try

        Return New ReadOnlyCollection(Of ExtendedProperty)(liste)
    End Function

#End Region

    ''' <summary>
    ''' Shared, so it can be used without an instance; blank type names map to AtDataType.None
    ''' before DataTypeConversion is consulted.
    ''' </summary>
    Public Shared Function GetDataTypeId(ByVal dataType As String, ByVal maxLength As Int32, ByVal dbAppType As DBAppType) As AtDataType
        If String.IsNullOrWhiteSpace(dataType) Then
            Return AtDataType.None
        End If

        Return DataTypeConversion.ConvertSqlDataTypeToDataType(dataType, maxLength, dbAppType)
    End Function

    Public Shared Function GetDataType(ByVal id As AtDataType, ByVal dbAppType As DBAppType) As String
        ' Any id whose numeric value is below 1 returns Nothing without consulting
        ' DataTypeConversion.
        If CInt(id) < 1 Then
            Return Nothing
        End If

        Return DataTypeConversion.GetSqlDataType(id, dbAppType)
    End Function

    ''' <summary>
    ''' Nothing as an Integer result is 0, so callers receive 0 both when the DataTypes table is
    ''' missing and when no row matches.
    ''' </summary>
    Public Function GetProviderDbType(ByVal dataType As String) As Integer
        If _dataTypes Is Nothing Then
            Return Nothing
        End If

        ' Single quotes are doubled for the DataTable.Select filter, e.g. O'Type becomes
        ' 'O''Type'; the first matching row is used.
        Dim rows As DataRow() = _dataTypes.Select("TypeName = '" & Replace(dataType, "'", "''") & "'")
        If rows.Length > 0 Then
            Return CInt(rows(0)("ProviderDbType"))
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Falls back to System.String when the DataTypes table is missing or no row matches;
    ''' Type.GetType returns Nothing when the DataType text cannot be resolved.
    ''' </summary>
    Public Function GetProviderDotNetType(ByVal dataType As String) As Type
        If _dataTypes Is Nothing Then
            Return GetType(String)
        End If

        Dim rows As DataRow() = _dataTypes.Select("TypeName = '" & Replace(dataType, "'", "''") & "'")
        If rows.Length > 0 Then
            Return Type.GetType(rows(0)("DataType").ToString)
        Else
            Return GetType(String)
        End If
    End Function

    ''' <summary>
    ''' Shadows the base member of the same name and works on the base Connection instead of a new
    ''' one; it returns Nothing when there is no connection.
    ''' </summary>
    Private Shadows Function GetDataTypes() As DataTable
        If Me.Connection Is Nothing Then
            Return Nothing
        End If

        ' The prior state is kept so that the Finally block restores it: the connection is closed
        ' afterwards only if it was not open before.
        Dim stateVorher As ConnectionState = Me.Connection.State

        Try
            OpenConnection()
            Try
                ' An ArgumentNullException from GetSchema yields Nothing, which leaves the type
                ' lookups on their defaults; other exceptions propagate after the Finally block
                ' has run.
                Return Me.Connection.GetSchema("DataTypes")
            Catch ex As ArgumentNullException
                Return Nothing
            End Try
        Finally
            If stateVorher.HasFlag(ConnectionState.Open) = False Then
                CloseConnection()
            End If
        End Try
    End Function

    ' Mono's ODBC provider has no GetSchema; the same rows come from INFORMATION_SCHEMA.
    Private Shared Function ReadSchema(connection As DbConnection, collection As String) As DataTable
        Try
            Return connection.GetSchema(collection)
        Catch ex As ArgumentNullException
            ' Only ArgumentNullException switches to the query; the fallback runs on the
            ' connection that the caller already opened and is limited to the current database
            ' through DATABASE().
            Using command = connection.CreateCommand()
                ' The four selected columns match the positions that GetShemaTables and
                ' IsUserTable read; "Views" returns only VIEW rows, and any other collection name
                ' returns all rows except VIEW ones, which IsUserTable then filters further.
                command.CommandText = "SELECT TABLE_CATALOG, TABLE_SCHEMA, TABLE_NAME, TABLE_TYPE FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE " & If(collection = "Views", "= 'VIEW'", "<> 'VIEW'")
                Dim data As New DataTable()
                Using reader = command.ExecuteReader()
                    ' DataTable.Load reads all rows before the reader is disposed, so the returned
                    ' table stands on its own.
                    data.Load(reader)
                End Using
                Return data
            End Using
        End Try
    End Function

    ''' <summary>
    ''' Maps DBAppType to the resource-key prefix; any other type yields an empty prefix, so the
    ''' keys start with the underscore.
    ''' </summary>
    Private Function GetPrefix() As String
        Select Case Me.DBAppType
            Case DBAppType.MSSql : Return "MSS"
            Case DBAppType.Anywhere : Return "Any"
            Case Else : Return ""
        End Select
    End Function

#End Region

#Region " Dispose "

    ''' <summary>
    ''' Keeps the cache clearing to the first Dispose call.
    ''' </summary>
    Private disposedValue As Boolean

    ''' <summary>
    ''' The cached lists are cleared only when disposing is True; MyBase.Dispose is called on every
    ''' invocation, repeated ones included.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The properties treat Nothing as not loaded, so reading them after disposal goes
                ' back to the loaders.
                Me._ShemaTables = Nothing
                Me._Tables = Nothing
                Me._ForeignKeys = Nothing
                Me._PrimaryKeys = Nothing
                Me._UniqueKeys = Nothing
                Me._Constraints = Nothing
                Me._AllColumns = Nothing
                Me._ExtendedProperties = Nothing
            End If
            Me.disposedValue = True
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
