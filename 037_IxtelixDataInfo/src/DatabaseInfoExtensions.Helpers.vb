' Extension and helper routines around DatabaseInfo: they flatten schema collections into name
' arrays, find columns and tables by name, save foreign keys to a pipe-separated text file and
' load them back, back up Anywhere database files, and run shell commands. Saving and loading
' share GetForeignKeysFilePath, and both map columns to ForeignKey's writable properties by name
' through TypeDescriptor. The three backup helpers derive the same "_Bak" folder beside the
' database file, so restore and delete only act after AnyDBCreateBackup has run.
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Text
Partial Public Module DatabaseInfoExtensions
    ''' <summary>
    ''' Gibt die Spaltennamen aller übergebenen Primärschlüsselspalten als Stringarray zurück
    ''' </summary>
    ''' <returns>
    ''' Stringarray mit den Spaltennamen
    ''' oder ein leeres Array, wenn keine Primärschlüsselspalten übergeben wurden
    ''' </returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ToPkColArray(pkList As ObjectModel.ReadOnlyCollection(Of PrimaryKey)) As String()
        ' A null list throws, while an empty list returns the shared empty array rather than
        ' allocating a new one.
        If pkList Is Nothing Then Throw New ArgumentNullException(NameOf(pkList))
        If pkList.Count = 0 Then Return Array.Empty(Of String)
        Dim _RetLst As New List(Of String)
        ' Result order follows the collection, so element i of the array is the name of item i in
        ' pkList.
        For Each itm As PrimaryKey In pkList
            _RetLst.Add(itm.ColumnName)
        Next
        Return _RetLst.ToArray
    End Function
    ''' <summary>
    ''' Gibt die Spaltennamen aller übergebenen Spalten als Stringarray zurück
    ''' </summary>
    ''' <returns>
    ''' Stringarray mit den Spaltennamen
    ''' oder ein leeres Array, wenn keine Spalten übergeben wurden
    ''' </returns>
    <Runtime.CompilerServices.Extension()>
    Public Function ToColNameArray(colList As ObjectModel.ReadOnlyCollection(Of ShemaColumn)) As String()
        If colList Is Nothing Then Throw New ArgumentNullException(NameOf(colList))
        If colList.Count = 0 Then Return Array.Empty(Of String)
        Dim _RetLst As New List(Of String)
        For Each itm As ShemaColumn In colList
            _RetLst.Add(itm.ColumnName)
        Next
        Return _RetLst.ToArray
    End Function
    <Runtime.CompilerServices.Extension()>
    Friend Function ToTableNameArray(tblList As ObjectModel.ReadOnlyCollection(Of ShemaTable)) As String()
        If tblList Is Nothing Then Throw New ArgumentNullException(NameOf(tblList))
        If tblList.Count = 0 Then Return Array.Empty(Of String)
        Dim _RetLst As New List(Of String)
        For Each itm As ShemaTable In tblList
            _RetLst.Add(itm.Name)
        Next
        Return _RetLst.ToArray
    End Function
    <Runtime.CompilerServices.Extension()>
    Friend Function ToViewNameArray(vwList As ObjectModel.ReadOnlyCollection(Of ShemaView)) As String()
        If vwList Is Nothing Then Throw New ArgumentNullException(NameOf(vwList))
        If vwList.Count = 0 Then Return Array.Empty(Of String)
        Dim _RetLst As New List(Of String)
        For Each itm As ShemaView In vwList
            _RetLst.Add(itm.Name)
        Next
        Return _RetLst.ToArray
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Find(colList As ObjectModel.ReadOnlyCollection(Of ShemaColumn), tableName As String, columnName As String) As ShemaColumn
        If colList Is Nothing Then Throw New ArgumentNullException(NameOf(colList))
        ' Unlike the list argument, blank lookup keys are not errors: they return Nothing, the
        ' same as a search with no match.
        If colList.Count = 0 Then Return Nothing
        If String.IsNullOrWhiteSpace(tableName) Then Return Nothing
        If String.IsNullOrWhiteSpace(columnName) Then Return Nothing
        ' Table and column must both match, ignoring case under the current culture; if several
        ' entries match, the first in collection order is returned.
        Return colList.Where(Function(itm) String.Equals(itm.TableName, tableName, StringComparison.CurrentCultureIgnoreCase) AndAlso
                                           String.Equals(itm.ColumnName, columnName, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function Find(tblList As ObjectModel.ReadOnlyCollection(Of ShemaTable), tableName As String) As ShemaTable
        If tblList Is Nothing Then Throw New ArgumentNullException(NameOf(tblList))
        If tblList.Count = 0 Then Return Nothing
        If String.IsNullOrWhiteSpace(tableName) Then Return Nothing
        ' Matches on Name with the same culture-aware, case-insensitive rule; Nothing means no
        ' such table.
        Return tblList.Where(Function(itm) String.Equals(itm.Name, tableName, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SaveForeignKeys(dbInfo As DatabaseInfo)
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        ' Saving and loading both resolve the path through GetForeignKeysFilePath, so a file
        ' written here is the one LoadForeignKeys later finds for the same app type, server and
        ' database.
        Call SaveForeignKeys(dbInfo, GetForeignKeysFilePath(dbInfo))
    End Sub
    Private Function GetForeignKeysFilePath(dbInfo As DatabaseInfo) As String
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        Dim _FileNameBuilder As New StringBuilder
        ' Every type other than Anywhere, including Unknown, gets the "SQL_" prefix.
        If dbInfo.DBAppType = DBAppType.Anywhere Then
            _FileNameBuilder.Append("ANY_")
        Else
            _FileNameBuilder.Append("SQL_")
        End If
        ' Blank parts are skipped along with their separator, so no double underscores appear.
        If Not String.IsNullOrWhiteSpace(dbInfo.DBServerName) Then
            _FileNameBuilder.Append(dbInfo.DBServerName)
            _FileNameBuilder.Append("_")
        End If
        If Not String.IsNullOrWhiteSpace(dbInfo.DBName) Then
            _FileNameBuilder.Append(dbInfo.DBName)
            _FileNameBuilder.Append("_")
        End If
        ' For example, MSSql on server "SRV1" with database "Sales" gives
        ' "SQL_SRV1_Sales_ForeignKeys.save", and Anywhere with no server gives
        ' "ANY_Sales_ForeignKeys.save".
        _FileNameBuilder.Append("ForeignKeys.save")
        ' GetCommonAppDataPath creates the tool folder under the common application data directory
        ' if it is missing.
        Return Path.Combine(GetCommonAppDataPath, _FileNameBuilder.ToString)
    End Function
    Private Sub SaveForeignKeys(dbInfo As DatabaseInfo, filePath As String)
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException(NameOf(filePath))

        Dim _DirectoryName As String = Path.GetDirectoryName(filePath)
        If Not Directory.Exists(_DirectoryName) Then
            Directory.CreateDirectory(_DirectoryName)
            ' The second existence check turns a silent creation failure into an explicit error
            ' before the writer is opened.
            If Not Directory.Exists(_DirectoryName) Then Throw New InvalidOperationException($"Pfad zum speicherort ""{_DirectoryName}"" ist nicht vorhanden")
        End If

        ' False for append means each save replaces the whole file.
        Using writer = New StreamWriter(filePath, False, System.Text.Encoding.UTF8)
            ' The same descriptor collection drives the header and every row, so column order
            ' stays the same throughout the file.
            Dim _Props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(ForeignKey))
            Dim _HeaderBuilder As New StringBuilder
            For Each itm As PropertyDescriptor In _Props
                ' Read-only properties are skipped because they could not be set again when the
                ' file is loaded.
                If itm.IsReadOnly Then Continue For
                If _HeaderBuilder.Length > 0 Then _HeaderBuilder.Append("|"c)
                _HeaderBuilder.Append(itm.Name)
            Next
            writer.WriteLine(_HeaderBuilder.ToString)
            For Each foreignKey As ForeignKey In dbInfo.ForeignKeys
                writer.WriteLine(CreateRow(foreignKey, _Props))
            Next
            writer.Flush()
        End Using
    End Sub
    Private Function CreateRow(foreignKey As ForeignKey, prps As PropertyDescriptorCollection) As String
        If foreignKey Is Nothing Then Throw New ArgumentNullException(NameOf(foreignKey))
        If prps Is Nothing Then Throw New ArgumentNullException(NameOf(prps))
        ' With no properties there is nothing to write, so the row is an empty line.
        If prps.Count = 0 Then Return ""
        Dim _RetBld As New StringBuilder
        For Each itm As PropertyDescriptor In prps
            If itm.IsReadOnly Then Continue For
            If _RetBld.Length > 0 Then _RetBld.Append("|"c)
            ' Booleans are written as integers, which in VB gives -1 for True and 0 for False.
            If itm.PropertyType Is GetType(Boolean) Then
                _RetBld.Append(CInt(itm.GetValue(foreignKey)))
            Else
                ' Append(Object) writes the value's text, so a Nothing value leaves an empty field
                ' between the separators.
                _RetBld.Append(itm.GetValue(foreignKey))
            End If
        Next
        Return _RetBld.ToString
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function LoadForeignKeys(dbInfo As DatabaseInfo) As ObjectModel.ReadOnlyCollection(Of ForeignKey)
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        Dim _FilePath As String = GetForeignKeysFilePath(dbInfo)
        ' A missing file returns Nothing, while a file holding only the header yields an empty
        ' collection.
        If Not File.Exists(_FilePath) Then Return Nothing
        Return LoadForeignKeys(dbInfo, _FilePath)
    End Function
    Private Function LoadForeignKeys(dbInfo As DatabaseInfo, filePath As String) As ObjectModel.ReadOnlyCollection(Of ForeignKey)
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        If String.IsNullOrWhiteSpace(filePath) Then Throw New ArgumentNullException(NameOf(filePath))
        If Not File.Exists(filePath) Then Throw New FileNotFoundException($"Die Datei ""{filePath}"" konnte nicht gefunden werden")

        Dim _RetLst As New List(Of ForeignKey)
        Using reader = New StreamReader(filePath, System.Text.Encoding.UTF8)
            Dim _IsFirstRow As Boolean = True
            Dim _Props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(ForeignKey))
            ' Stays empty until the header line has been read; every later line is validated
            ' against its length.
            Dim _PrpNames As String() = Array.Empty(Of String)
            Do While Not reader.EndOfStream
                Dim _Line As String = reader.ReadLine
                If _IsFirstRow Then
                    ' The first line names the columns and fixes their order for all data rows.
                    _PrpNames = _Line.Split("|"c)
                Else
                    ' Each row is built for the DatabaseInfo's current app type, not for the type
                    ' encoded in the file name.
                    _RetLst.Add(CreateForeignKeyObj(dbInfo.DBAppType, _Line, _PrpNames, _Props))
                End If
                _IsFirstRow = False
            Loop
        End Using
        ' The loaded list replaces the foreign keys cached on dbInfo, and the same collection is
        ' returned through its ForeignKeys property.
        dbInfo._ForeignKeys = New ObjectModel.ReadOnlyCollection(Of ForeignKey)(_RetLst)
        Return dbInfo.ForeignKeys
    End Function
    Private Function CreateForeignKeyObj(dbAppType As DBAppType, row As String, prpNames As String(), prps As PropertyDescriptorCollection) As ForeignKey
        ' Blank lines produce Nothing, which the caller adds to the list as it is.
        If String.IsNullOrWhiteSpace(row) Then Return Nothing
        Dim _Values As String() = row.Split("|"c)
        ' A row with more or fewer fields than the header is rejected, so a separator inside a
        ' value makes the load fail.
        If _Values.Length <> prpNames.Length Then Throw New InvalidOperationException("Die Anzahl Werte stimmen nicht mit den Anzahl Überschriften überein!")
        Dim _FKey As New ForeignKey(dbAppType)
        For Indx = 0 To prpNames.Length - 1
            ' Lookup by header name ignores case; header names with no matching property give
            ' Nothing, and the null-conditional calls then skip that field.
            Dim pdsr As PropertyDescriptor = prps.Find(prpNames(Indx), True)
            ' The Boolean test comes before the numeric test, so a saved "-1" or "0" becomes True
            ' or False instead of an Integer.
            If pdsr?.PropertyType Is GetType(Boolean) Then
                pdsr?.SetValue(_FKey, CBool(_Values(Indx)))
            ElseIf IsNumeric(_Values(Indx)) Then
                pdsr?.SetValue(_FKey, CInt(_Values(Indx)))
            Else
                pdsr?.SetValue(_FKey, _Values(Indx))
            End If
        Next
        Return _FKey
    End Function

    ''' <summary>
    ''' Beendet die Datenbank mit dem DBStop
    ''' </summary>
    ''' <returns>
    ''' True = Sys DB wurde beendet
    ''' False = Fehler beim Beenden (DBStop Status kann sich auf 'fehler' befinden)
    ''' </returns>
    Public Function AnyStopDB(dbName As String) As Boolean
        ' A blank name is rejected without running any command.
        If String.IsNullOrWhiteSpace(dbName) Then Return False
        ' The name is inserted unquoted into a cmd.exe line, so names with shell metacharacters
        ' are refused.
        If dbName.IndexOfAny("&|<>^""%".ToCharArray) >= 0 Then Return False
        Try
            ' Runs with a visible window and waits for it; the exit code is not inspected, so True
            ' only means no exception was raised.
            RunCMD($"dbstop {dbName}", True, True, False)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Kopiert die Anywhere-Datenbank incl. Protokolldatei (LOG) nach: {Datenbankverzeichnis}/PATH{Dbdateiname}_Bak/{Dbname-en}
    ''' </summary>
    Public Function AnyDBCreateBackup(sysDBInfo As DBInfoBase) As Boolean
        If sysDBInfo Is Nothing Then Throw New ArgumentNullException(NameOf(sysDBInfo))

        ' Other database types have no files to copy, so they count as success.
        If sysDBInfo.DBAppType <> DBAppType.Anywhere Then Return True

        If Not File.Exists(sysDBInfo.DBFile) Then Return False

        Try
            Dim _DBFileName As String = Path.GetFileNameWithoutExtension(sysDBInfo.DBFile)
            Dim _Sourcepath_db As String = Path.GetDirectoryName(sysDBInfo.DBFile)

            ' For example, a DBFile of C:\Data\Sales.db gives C:\Data\Sales_Bak, holding Sales.db
            ' and Sales.log.
            Dim _BackupPath As String = Path.Combine(_Sourcepath_db, _DBFileName & "_Bak")
            Dim _SourceFile As String = sysDBInfo.DBFile
            Dim _SourceLogFile As String = Path.Combine(_Sourcepath_db, _DBFileName & ".log")
            Dim _TargetFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceFile))
            Dim _TargetLogFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceLogFile))

            ' Read-only attributes are cleared first so that the recursive delete of an earlier
            ' backup does not fail on those files.
            If File.Exists(_TargetFile) Then File.SetAttributes(_TargetFile, FileAttributes.Normal)
            If File.Exists(_TargetLogFile) Then File.SetAttributes(_TargetLogFile, FileAttributes.Normal)
            ' Any previous backup is removed completely, so the folder only ever holds the newest
            ' copy.
            If Directory.Exists(_BackupPath) Then Directory.Delete(_BackupPath, True)
            Directory.CreateDirectory(_BackupPath)

            File.Copy(_SourceFile, _TargetFile, True)
            ' The log file is optional; a database without one is still backed up.
            If File.Exists(_SourceLogFile) Then File.Copy(_SourceLogFile, _TargetLogFile, True)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Kopiert die im Backup vorhandenen Db-Dateien nach: {Datenbankverzeichnis}
    ''' und löscht dann das Backup
    ''' </summary>
    Public Function AnyDBRestoreBackup(sysDBInfo As DBInfoBase) As Boolean
        If sysDBInfo Is Nothing Then Throw New ArgumentNullException(NameOf(sysDBInfo))

        ' As in AnyDBCreateBackup, types other than Anywhere return True without touching any
        ' files.
        If sysDBInfo.DBAppType <> DBAppType.Anywhere Then Return True

        Try
            Dim _DBFileName As String = Path.GetFileNameWithoutExtension(sysDBInfo.DBFile)
            Dim _Sourcepath_db As String = Path.GetDirectoryName(sysDBInfo.DBFile)

            Dim _BackupPath As String = Path.Combine(_Sourcepath_db, _DBFileName & "_Bak")
            Dim _SourceFile As String = sysDBInfo.DBFile
            Dim _SourceLogFile As String = Path.Combine(_Sourcepath_db, _DBFileName & ".log")

            ' Without a backup folder there is nothing to restore, and the method still returns
            ' True.
            If Directory.Exists(_BackupPath) Then
                Dim _TargetFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceFile))
                Dim _TargetLogFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceLogFile))
                If File.Exists(_TargetFile) Then File.SetAttributes(_TargetFile, FileAttributes.Normal)
                If File.Exists(_TargetLogFile) Then File.SetAttributes(_TargetLogFile, FileAttributes.Normal)
                ' The live database file's attributes are set unconditionally, so a missing
                ' database file raises an exception and the method returns False.
                File.SetAttributes(_SourceFile, FileAttributes.Normal)
                If File.Exists(_SourceLogFile) Then File.SetAttributes(_SourceLogFile, FileAttributes.Normal)
                ' Backup copies overwrite the live files, and only files present in the backup are
                ' copied.
                If File.Exists(_TargetFile) Then File.Copy(_TargetFile, _SourceFile, True)
                If File.Exists(_TargetLogFile) Then File.Copy(_TargetLogFile, _SourceLogFile, True)

                ' The backup is removed after a successful copy, so a restore can only be done
                ' once per backup.
                Directory.Delete(_BackupPath, True)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Löscht nur das Backup
    ''' </summary>
    Public Function AnyDBDeleteBackup(sysDBInfo As DBInfoBase) As Boolean
        If sysDBInfo Is Nothing Then Throw New ArgumentNullException(NameOf(sysDBInfo))

        ' Only Anywhere databases have a backup folder to delete.
        If sysDBInfo.DBAppType <> DBAppType.Anywhere Then Return True

        Try
            Dim _DBFileName As String = Path.GetFileNameWithoutExtension(sysDBInfo.DBFile)
            Dim _Sourcepath_db As String = Path.GetDirectoryName(sysDBInfo.DBFile)

            Dim _BackupPath As String = Path.Combine(_Sourcepath_db, _DBFileName & "_Bak")
            Dim _SourceFile As String = sysDBInfo.DBFile
            Dim _SourceLogFile As String = Path.Combine(_Sourcepath_db, _DBFileName & ".log")

            ' A missing backup folder counts as success.
            If Directory.Exists(_BackupPath) Then
                Dim _TargetFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceFile))
                Dim _TargetLogFile As String = Path.Combine(_BackupPath, Path.GetFileName(_SourceLogFile))

                If File.Exists(_TargetFile) Then File.SetAttributes(_TargetFile, FileAttributes.Normal)
                If File.Exists(_TargetLogFile) Then File.SetAttributes(_TargetLogFile, FileAttributes.Normal)

                ' Attributes were cleared just before, so read-only copies do not block the
                ' recursive delete.
                Directory.Delete(_BackupPath, True)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Führt ein Kommando mit der MS-DOS-Eingabeaufforderung aus
    ''' Es wird nicht auf die Datei geprüft, noch wird der WorkingDir umgestellt!!
    ''' </summary>
    ''' <param name="command">Das auszuführende Kommando</param>
    ''' <param name="ShowWindow">Angabe, ob das Konsolenfenster sichtbar sein soll</param>
    ''' <param name="WaitForProcessComplete">Gibt an, ob auf das Beenden des Vorgangs gewartet werden soll</param>
    ''' <param name="permanent">Gibt an, ob das CMD-Fenster geöffnet bleiben soll</param>
    ''' <returns>Den ProzessExitcode (wenn nicht auf Beendigung gewartet wird = 0)</returns>
    Public Function RunCMD(command As String,
                           Optional ShowWindow As Boolean = False,
                           Optional WaitForProcessComplete As Boolean = False,
                           Optional permanent As Boolean = False) As Integer
        Using _Proc As New Process
        ' The arguments become " /K command" only when the window is shown and permanent is set;
        ' otherwise "/C" makes cmd.exe exit after the command.
        Dim _Startinfo As New ProcessStartInfo
        ' Parameterzuweisung bzw. Kommandoübergabe
        _Startinfo.Arguments = " " & If(ShowWindow AndAlso permanent, "/K", "/C") & " " & command
        ' Eingabeaufforderung öffnen
        _Startinfo.FileName = "cmd.exe"
        ' A hidden run needs both CreateNoWindow and a Hidden window style.
        _Startinfo.CreateNoWindow = Not ShowWindow
        If ShowWindow Then
            _Startinfo.WindowStyle = ProcessWindowStyle.Normal
        Else
            _Startinfo.WindowStyle = ProcessWindowStyle.Hidden
        End If

        _Proc.StartInfo = _Startinfo
        _Proc.Start()

        ' Wenn auf Beendigung des Prozesses gewartet werden soll
        If WaitForProcessComplete Then
            ' Polls HasExited in a loop until the process ends instead of blocking on a wait call.
            While Not _Proc.HasExited : End While
            ' Returning inside Using still disposes the process object.
            Return _Proc.ExitCode
        End If
        End Using
        ' Without waiting, the exit code is unknown and 0 is returned.
        Return 0
    End Function


    Friend Function IsFileOpen([file] As FileInfo) As Boolean
        Try
            ' The file counts as open if it cannot be opened exclusively for reading and writing;
            ' the handle is closed at once when the open succeeds.
            [file].Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        Catch ex As Exception
            ' Only IOExceptions whose low error code IsFileLocked accepts count as locked; other
            ' failures, such as a missing file or denied access, return False.
            If TypeOf ex Is IOException AndAlso IsFileLocked(ex) Then
                Return True
            End If
        End Try

        Return False
    End Function
    Private Function IsFileLocked(exception As Exception) As Boolean
        ' Masking with (1 << 16) - 1 keeps the low 16 bits of the HRESULT, so an HRESULT ending in
        ' 0x0020 yields 32.
        Dim _ErrCode As Integer = Runtime.InteropServices.Marshal.GetHRForException(exception) And ((1 << 16) - 1)
        Return _ErrCode = 32 OrElse _ErrCode = 33
    End Function

    Private Function GetDataSourceInformation(connection As System.Data.Common.DbConnection) As DataTable
        If connection Is Nothing Then Return Nothing
        ' The starting state is recorded so the connection is left the way the caller passed it
        ' in.
        Dim _ConnStateBefore As ConnectionState = connection.State
        Try
            ' HasFlag checks the Open bit, so a connection that is already open is used without
            ' reopening.
            If Not _ConnStateBefore.HasFlag(ConnectionState.Open) Then connection.Open()
            Try
                Return connection.GetSchema("DataSourceInformation")
            Catch ex As ArgumentNullException
                ' A GetSchema call that throws ArgumentNullException is treated as "no
                ' information" rather than as an error.
                Return Nothing
            End Try
        Finally
            ' Runs even when GetSchema throws, closing only a connection that this method opened.
            If Not _ConnStateBefore.HasFlag(ConnectionState.Open) Then connection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Gibt das Ergebnis der Abfrage auf die DataSourceInformation 
    ''' (Query the DataSourceInformation collecton using GetSchema())
    ''' zurück
    ''' </summary>
    ''' <param name="connection">Die zu testende Verbindung</param>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetDBAppInfo(connection As System.Data.Common.DbConnection) As DBAppInfo
        ' A null connection returns the structure's default value, with Name and Version Nothing.
        If connection Is Nothing Then Return Nothing
        Dim _DataSourceTbl As DataTable = GetDataSourceInformation(connection)
        ' Missing schema data is an error rather than an Unknown result.
        If _DataSourceTbl Is Nothing OrElse _DataSourceTbl.Rows.Count = 0 Then Throw New InvalidOperationException("DB App Typ konnte nicht ermittelt werden.")
        Try
            ' Only the first row of the DataSourceInformation table is read.
            Dim _DBAppName As String = CType(_DataSourceTbl.Rows(0)("DataSourceProductName"), String)
            Dim _DBAppVersion As String = CType(_DataSourceTbl.Rows(0)("DataSourceProductVersion"), String)
            Dim _DBAppType As DBAppType = DBAppType.Unknown
            ' The match ignores case through ToUpperInvariant; any product other than these two is
            ' rejected instead of being returned as Unknown.
            Select Case _DBAppName.ToUpperInvariant
                Case "MICROSOFT SQL SERVER" : _DBAppType = DBAppType.MSSql
                Case "ADAPTIVE SERVER ANYWHERE" : _DBAppType = DBAppType.Anywhere
                Case Else : Throw New InvalidOperationException("DB App Typ konnte nicht ermittelt werden.")
            End Select

            Return New DBAppInfo(_DBAppName, _DBAppVersion, _DBAppType)
        Catch ex As Exception
            ' Every failure inside the block, including the rejection of an unknown product and
            ' DBNull conversion errors, is wrapped in one InvalidOperationException that keeps the
            ' cause as its inner exception.
            Throw New InvalidOperationException("Fehler beim Abrufen des DB App Typs:" & vbNewLine & ex.Message, ex)
        End Try
    End Function

End Module
