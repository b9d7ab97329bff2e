' Keeps a mapping from CSV column names to target table and field names, together with one row of
' CSV parsing options, in a two-table DataSet that is stored as an XML file along with its schema.
' Create builds the empty DataSet and writes it out. Load rebuilds the same schema, reads the file
' into it, then copies the first settings row into the private option fields behind the read-only
' properties. UpdateTableWithCsv brings the relation rows in line with the columns of a real CSV
' file, and Save writes the result back. Create or Load must run before Save, UpdateTableWithCsv
' or GetFieldRelationsByTable, since they all work on the shared DataSet.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.IO
Imports System.Resources

Public NotInheritable Class FieldRelationSettings

#Region "Constants"
    Private Const constRelTblName As String = "FieldRelations"
    Private Const constSettingTblName As String = "CsvSettings"
    Private Const constDsName As String = "CsvFieldRelations"

#End Region

#Region "Fields"
    ''' <summary>
    ''' Supplies the localized message texts for every exception thrown here, looked up by key from
    ''' the resources tied to this class.
    ''' </summary>
    Dim rm As New ResourceManager(GetType(FieldRelationSettings))
    Private _xmlFileName As String
    ''' <summary>
    ''' Holds both tables; stays Nothing until Create or Load runs.
    ''' </summary>
    Private _ds As DataSet
    ''' <summary>
    ''' Option defaults used until ReadSettings finds a settings row; they match the column defaults
    ''' of the settings table.
    ''' </summary>
    Private _delimiter As Char = ";"c
    Private _includeFieldNames As Boolean = False
    Private _hasFieldsEnclosedInQuotes As Boolean = False
    ''' <summary>
    ''' Comma-separated list kept as one string; the PrimaryFields property splits it on each read.
    ''' </summary>
    Private _primaryFields As String
    Private _htmlDecode As Boolean
    ''' <summary>
    ''' Wrapper over the relations table, rebuilt by Create and Load.
    ''' </summary>
    Private _fieldRels As FieldRelations
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Leaves the instance without data; set XmlFileName and call Load or Create before using it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads straight away, so the file must already exist or Load throws.
    ''' </summary>
    Public Sub New(ByVal xmlFileName As String)
        _xmlFileName = xmlFileName
        Me.Load()
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Setting this only changes the path; nothing is read or written until Load, Create or Save
    ''' runs.
    ''' </summary>
    Public Property XmlFileName() As String
        Get
            Return _xmlFileName
        End Get
        Set(ByVal value As String)
            _xmlFileName = value
        End Set
    End Property

    Public ReadOnly Property FieldRelations() As FieldRelations
        Get
            Return _fieldRels
        End Get
    End Property

    Public ReadOnly Property DsName() As String
        Get
            Return constDsName
        End Get
    End Property

    Public ReadOnly Property TblFieldRelName() As String
        Get
            Return constRelTblName
        End Get
    End Property

    Public ReadOnly Property TblSettingsName() As String
        Get
            Return constSettingTblName
        End Get
    End Property

    Public ReadOnly Property IncludeFieldNames() As Boolean
        Get
            Return _includeFieldNames
        End Get
    End Property

    Public ReadOnly Property Delimiter() As Char
        Get
            Return _delimiter
        End Get
    End Property

    Public ReadOnly Property HasFieldsEnclosedInQuotes() As Boolean
        Get
            Return _hasFieldsEnclosedInQuotes
        End Get
    End Property

    ''' <summary>
    ''' Splits on commas without trimming, so "Id,Name" gives {"Id","Name"} while "Id, Name" gives
    ''' {"Id"," Name"}; an empty or unset value gives an empty array rather than Nothing.
    ''' </summary>
    Public ReadOnly Property PrimaryFields() As String()
        Get
            Dim _out As String() = New String() {}
            ' Felder als Array returnieren
            If Not String.IsNullOrEmpty(_primaryFields) Then
                _out = CType(Split(_primaryFields, ",", -1, Microsoft.VisualBasic.CompareMethod.Binary), String())
            End If
            Return _out
        End Get
    End Property

    Public ReadOnly Property HtmlDecode() As Boolean
        Get
            Return _htmlDecode
        End Get
    End Property

#End Region

#Region "Methods"
    Public Function Create() As DataSet
        Return Create(_xmlFileName)
    End Function

    ''' <summary>
    ''' Rejects a path whose folder does not exist, including a bare file name, because
    ''' Path.GetDirectoryName then returns an empty string that Directory.Exists reports as missing.
    ''' On success it replaces any loaded data with empty tables and writes them out, so the
    ''' settings table in the file has no rows.
    ''' </summary>
    Public Function Create(ByVal xmlFileName As String) As DataSet
        If xmlFileName Is Nothing Or String.IsNullOrEmpty(xmlFileName) Then
            Throw New ArgumentException(rm.GetString("e_xmlNoFileName"), "xmlFileName")
        Else
            If Not Directory.Exists(Path.GetDirectoryName(xmlFileName)) Then
                Throw New ArgumentException(String.Format(rm.GetString("ae_FolderNotExist"), Path.GetDirectoryName(xmlFileName)), "xmlFileName")
            End If
        End If
        Try
            _xmlFileName = xmlFileName
            _ds = CreateFieldRelationsDataSet()
            _fieldRels = New FieldRelations(_ds.Tables(constRelTblName))
            Save(xmlFileName)
        Catch ex As Exception
            Throw
        End Try
        Return _ds
    End Function

    ''' <summary>
    ''' Builds the schema first and then reads the file into it, so both tables exist under the
    ''' expected names; ReadSettings runs last because it needs the loaded settings table.
    ''' </summary>
    Public Function Load() As DataSet
        If _xmlFileName Is Nothing Or String.IsNullOrEmpty(_xmlFileName) Then
            Throw New Exception(rm.GetString("e_xmlNoFileName"))
        Else
            If Not File.Exists(_xmlFileName) Then
                Throw New Exception(String.Format(rm.GetString("ae_xmlFileNotExists"), _xmlFileName))
            End If
        End If
        Try
            _ds = CreateFieldRelationsDataSet()
            _ds.ReadXml(_xmlFileName)
            _fieldRels = New FieldRelations(_ds.Tables(constRelTblName))
            ReadSettings()
            Return _ds
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Checks the file before storing the name, so a missing file leaves the previous XmlFileName
    ''' untouched.
    ''' </summary>
    Public Function Load(ByVal xmlFileName As String) As DataSet
        If String.IsNullOrEmpty(xmlFileName) Then
            Throw New ArgumentException(rm.GetString("e_xmlNoFileName"), "xmlFileName")
        Else
            If Not File.Exists(xmlFileName) Then
                Throw New ArgumentException(String.Format(rm.GetString("ae_xmlFileNotExists"), xmlFileName), "xmlFileName")
            End If
        End If
        _xmlFileName = xmlFileName
        Return Load()
    End Function

    Public Function Save() As Boolean
        Return Save(_xmlFileName)
    End Function

    ''' <summary>
    ''' Also makes the given path the current XmlFileName, so a later Save() without arguments
    ''' writes to the same file.
    ''' </summary>
    Public Function Save(ByVal xmlFileName As String) As Boolean

        If String.IsNullOrEmpty(xmlFileName) Then
            Throw New ArgumentException(rm.GetString("e_xmlNoFileName"), "xmlFileName")
        Else
            If Not Directory.Exists(Path.GetDirectoryName(xmlFileName)) Then
                Throw New ArgumentException(String.Format(rm.GetString("ae_FolderNotExist"), Path.GetDirectoryName(xmlFileName)), "xmlFileName")
            End If
        End If
        If _ds Is Nothing Then
            Throw New Exception(rm.GetString("ae_dataTblIsNothing"))
        Else
            Try
                _xmlFileName = xmlFileName
                ' Commits pending row changes, so rows marked deleted are dropped and only current
                ' rows are written.
                _ds.AcceptChanges()
                ' WriteSchema stores the table layout in the file, keeping column types and keys
                ' when it is read back.
                _ds.WriteXml(xmlFileName, XmlWriteMode.WriteSchema)
                Return True
            Catch ex As Exception
                Throw
            End Try
        End If
    End Function

    ''' <summary>
    ''' Adds a relation row for each CSV column not yet listed and removes rows whose CSV name no
    ''' longer occurs, keeping existing target mappings. The option arguments only steer CsvParser;
    ''' they are not stored in the settings table, and nothing reaches disk until Save is called.
    ''' </summary>
    Public Function UpdateTableWithCsv(ByVal csvFileName As String, ByVal includeFieldNames As Boolean, ByVal delimiter As Char, ByVal hasFieldsEnclosedInQuotes As Boolean, htmlDecode As Boolean) As Boolean
        If _ds Is Nothing Then
            Throw New Exception(rm.GetString("e_TableNotLoaded"))
        Else
            If String.IsNullOrEmpty(csvFileName) Then
                Throw New ArgumentException(rm.GetString("ae_csvNoFileName"), "csvFileName")
            Else
                If Not File.Exists(csvFileName) Then
                    Throw New ArgumentException(String.Format(rm.GetString("ae_csvFileNotExists"), csvFileName), "csvFileName")
                End If
            End If
            If String.IsNullOrEmpty(delimiter) Then
                Throw New ArgumentException(rm.GetString("e_NoDelimiter"), "delimiter")
            End If
        End If
        Try
            Dim csv As New CsvParser(csvFileName, includeFieldNames, delimiter, hasFieldsEnclosedInQuotes)
            Dim tbl As DataTable = csv.Read
            Dim colName As String = ""
            Dim dsRow As DataRow
            For Each col As DataColumn In tbl.Columns
                ' Compares only with the column just before, so equal names are caught here only
                ' when they sit next to each other.
                If colName = col.ColumnName Then
                    Throw New Exception(String.Format(rm.GetString("e_FoundDuplicateColumn"), col.ColumnName))
                End If
                ' Find searches the primary key, which is CsvFieldName alone, so a column already
                ' mapped keeps its TableName and TblFieldName.
                If _ds.Tables(Me.TblFieldRelName).Rows.Find(col.ColumnName) Is Nothing Then
                    Dim newRow As DataRow = _ds.Tables(Me.TblFieldRelName).NewRow
                    ' Column 0 is CsvFieldName; the other two columns take their default empty
                    ' string.
                    newRow(0) = col.ColumnName
                    newRow.EndEdit()
                    _ds.Tables(Me.TblFieldRelName).Rows.Add(newRow)
                End If
                colName = col.ColumnName
            Next

            ' Jetzt noch die FieldRelations auf Vorhandensein in der CSV überprüfen ... 
            Dim _delRows As String() = New String() {}
            Dim _idx As Integer = 0
            ' Names are gathered first and deleted in a second pass, so the Rows collection is not
            ' changed while this loop walks it. Example: relations A, B, C checked against CSV
            ' columns A, C collect {"B"}.
            For Each _relRow As DataRow In _ds.Tables(Me.TblFieldRelName).Rows
                If tbl.Columns(_relRow(0).ToString) Is Nothing Then
                    ReDim Preserve _delRows(_idx)
                    _delRows(_idx) = _relRow(0).ToString
                    _idx += 1
                End If
            Next
            If Not _delRows Is Nothing Then
                ' With nothing collected the array stays empty, LBound is 0 and UBound is -1, so
                ' the loop body does not run.
                For i As Integer = LBound(_delRows) To UBound(_delRows)
                    dsRow = _ds.Tables(Me.TblFieldRelName).Rows.Find(_delRows(i))
                    If Not dsRow Is Nothing Then
                        dsRow.Delete()
                    End If
                Next
            End If
            ' Removes the rows marked deleted and marks the added ones unchanged.
            _ds.AcceptChanges()
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Hands the shared relations table plus the table name to FieldRelations; needs Create or Load
    ''' first, since _ds is Nothing before then.
    ''' </summary>
    Public Function GetFieldRelationsByTable(ByVal tableName As String) As FieldRelations
        Return New FieldRelations(Me._ds.Tables(constRelTblName), tableName)
    End Function

    ''' <summary>
    ''' Reads only the first settings row; if the table is empty, as after Create, the option fields
    ''' keep their current values.
    ''' </summary>
    Private Sub ReadSettings()
        If Not _ds Is Nothing Then
            If _ds.Tables(Me.TblSettingsName).Rows.Count > 0 Then
                Dim row As DataRow = _ds.Tables(Me.TblSettingsName).Rows(0)
                ' The column name must match the one defined in CreateCsvSettingsTable exactly, so
                ' both must change together.
                _includeFieldNames = CType(row.Item("IncudeFieldNames"), Boolean)
                _delimiter = CType(row.Item("Delimiter"), Char)
                _hasFieldsEnclosedInQuotes = CType(row.Item("HasFieldsEnclosedInQuotes"), Boolean)
                _primaryFields = CType(row.Item("PrimaryFields"), String)
                _htmlDecode = CType(row.Item("HtmlDecode"), Boolean)
            End If
        End If
    End Sub

#Region "Create DataSet"
    Private Function CreateFieldRelationsDataSet() As DataSet
        Dim ds As New DataSet(constDsName)

        ds.Tables.Add(CreateFieldRelationsTable())
        ds.Tables.Add(CreateCsvSettingsTable())
        Return ds
    End Function

    ''' <summary>
    ''' CsvFieldName alone becomes the primary key, so each CSV column can appear once, while Index1
    ''' adds a unique constraint over all three columns.
    ''' </summary>
    Private Function CreateFieldRelationsTable() As DataTable
        Dim tbl As DataTable = New DataTable(constRelTblName)
        Dim col As DataColumn

        'Primary key bestehend aus drei Spalten erzeugen und dem Array hinzufügen
        Dim pk(2) As DataColumn
        Dim uk(0) As DataColumn

        col = New DataColumn("CsvFieldName", Type.GetType("System.String"))
        pk(0) = col
        uk(0) = col
        With col
            .AllowDBNull = False
            .Unique = True
            .Caption = "CSV Feldname"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("TableName", Type.GetType("System.String"))
        pk(1) = col
        With col
            .AllowDBNull = True
            .DefaultValue = ""
            .Caption = "Tabellenname"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("TblFieldName", Type.GetType("System.String"))
        pk(2) = col
        With col
            .AllowDBNull = True
            .DefaultValue = ""
            .Caption = "Tabellen Feldname"
            tbl.Columns.Add(col)
        End With

        ' Using uk as the key is what lets Rows.Find in UpdateTableWithCsv look rows up by CSV
        ' name alone.
        tbl.PrimaryKey = uk
        Dim Constraint As New UniqueConstraint("Index1", pk)
        tbl.Constraints.Add(Constraint)
        Return tbl
    End Function

    ''' <summary>
    ''' Keyed by SettingName, which defaults to "Default"; ReadSettings reads only the first row.
    ''' </summary>
    Private Function CreateCsvSettingsTable() As DataTable
        Dim tbl As DataTable = New DataTable(constSettingTblName)
        Dim col As DataColumn
        Dim pk(0) As DataColumn

        'Primary key create and add to primary key array
        col = New DataColumn("SettingName", Type.GetType("System.String"))
        pk(0) = col
        With col
            .AllowDBNull = False
            .Unique = True
            .DefaultValue = "Default"
            .Caption = "Einstellungsname"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("IncudeFieldNames", Type.GetType("System.Boolean"))
        With col
            .AllowDBNull = False
            .DefaultValue = False
            .Caption = "Erste Zeiele enthält Feldnamen"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("Delimiter", Type.GetType("System.Char"))
        With col
            .AllowDBNull = False
            ' The string default ";" is converted to the Char column type, matching the default of
            ' _delimiter.
            .DefaultValue = ";"
            .Caption = "Spaltentrennzeichen"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("HasFieldsEnclosedInQuotes", Type.GetType("System.Boolean"))
        With col
            .AllowDBNull = False
            .DefaultValue = False
            .Caption = "Feldinhalt ist in Anführungszeichen eingeschlossen"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("PrimaryFields", Type.GetType("System.String"))
        With col
            .AllowDBNull = False
            ' Empty by default, which the PrimaryFields property turns into an empty array.
            .DefaultValue = ""
            .Caption = "Primärschlüssel-Felder"
            tbl.Columns.Add(col)
        End With

        col = New DataColumn("HtmlDecode", Type.GetType("System.Boolean"))
        With col
            .AllowDBNull = False
            .DefaultValue = False
            .Caption = "Feldinhalt HTML Dekodieren"
            tbl.Columns.Add(col)
        End With
        tbl.PrimaryKey = pk
        Return tbl
    End Function
#End Region

#End Region

End Class
