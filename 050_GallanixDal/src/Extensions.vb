' Helpers for the database layer: locating the schema definition file relative to the running
' program, and reading or writing the database version number. The version is kept in a
' system-parameter store reached through SQL text from the DBMigCommands resources: a parameter
' key with a Guid id, a default value, and a data value looked up by that Guid. GetDBVersion
' prefers the data value and falls back to the default, while SetDBVersion writes both and creates
' the key and data value when missing. Each call opens and disposes its own connection.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

Friend Module Extensions

    ''' <summary>
    ''' Per-machine folder shared by all users, unlike the per-user registry settings in
    ''' ConnStrExtensions.
    ''' </summary>
    Friend LogDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Gallanix", "Log")

    ''' <summary>
    ''' Expects the schema one folder above the entry executable's folder. For example,
    ''' C:\App\bin\Gallanix.exe gives C:\App\DBDef\GallanixDBShema.dbdf.
    ''' </summary>
    Friend Function GetSchemaFilePath() As String
        ' A host without an entry assembly (a test runner) takes its application folder.
        Dim asmPath As String = If(Assembly.GetEntryAssembly Is Nothing, AppDomain.CurrentDomain.BaseDirectory, Path.GetDirectoryName(Assembly.GetEntryAssembly.Location))
        ' The ".." segment steps out of the executable's folder; GetFullPath then collapses it, so
        ' the result and the error message show a normalized path.
        asmPath = Path.Combine(asmPath, "..", "DBDef", "GallanixDBShema.dbdf")
        asmPath = Path.GetFullPath(asmPath)
        If Not File.Exists(asmPath) Then
            Throw New InvalidOperationException(String.Format("Die angegebene Datei ""{0}"" konnte nicht gefunden werden.", asmPath))
        End If
        Return asmPath
    End Function

    Friend Function GetDBVersion(ByVal connStr As String) As Integer
        ' Whitespace-only strings also raise ArgumentNullException.
        If String.IsNullOrWhiteSpace(connStr) Then Throw New ArgumentNullException("connStr")
        Using db As New SqlConnection(connStr)
            db.Open()
            Dim cmd As New SqlClient.SqlCommand(My.Resources.DBMigCommands.SysParamGetKey, db)
            Dim res As Object = cmd.ExecuteScalar
            If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                ' The key result must be Guid text, otherwise the Guid constructor throws.
                Dim keyID As Guid = New Guid(res.ToString)
                ' The key's Guid is inserted into the SQL text through the resource's {0}
                ' placeholder.
                cmd = New SqlClient.SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamDataGetValue, keyID.ToString), db)
                res = cmd.ExecuteScalar
                If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                    ' Returning inside Using still disposes the connection, so skipping db.Close
                    ' is harmless.
                    Return CInt(res)
                Else
                    ' No data value for the key, so the default value is used instead.
                    cmd = New SqlCommand(My.Resources.DBMigCommands.SysParamGetDefVal, db)
                    res = cmd.ExecuteScalar
                    If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                        Return CInt(res)
                    End If
                End If
            End If
            db.Close()
        End Using
        ' -1 means no version was found, for example a database with no parameter key, or a key
        ' with neither a data nor a default value.
        Return -1
    End Function

    Friend Sub SetDBVersion(ByVal connStr As String, ByVal dbVersion As Integer)
        If String.IsNullOrWhiteSpace(connStr) Then Throw New ArgumentNullException("connStr")
        Using db As New SqlConnection(connStr)
            db.Open()
            Dim cmd As New SqlCommand(My.Resources.DBMigCommands.SysParamGetKey, db)
            Dim res As Object = cmd.ExecuteScalar
            If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                'key exitent
                cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamUpdateDefVal, dbVersion), db)
                cmd.ExecuteNonQuery()
                Dim keyID As Guid = New Guid(res.ToString)
                cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamDataGetValue, keyID.ToString), db)
                res = cmd.ExecuteScalar
                If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                    ' Placeholders are {0} for the version and {1} for the key Guid.
                    cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamDataUpdateValue, dbVersion, keyID.ToString), db)
                    cmd.ExecuteNonQuery()
                Else
                    cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamDataCreateValue, dbVersion, keyID.ToString), db)
                    cmd.ExecuteNonQuery()
                End If
            Else
                ' No key yet: create the default value, then read the key again to get its Guid;
                ' if that read returns nothing, no data value is written.
                cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamCreateDefVal, dbVersion), db)
                cmd.ExecuteNonQuery()
                cmd = New SqlCommand(My.Resources.DBMigCommands.SysParamGetKey, db)
                res = cmd.ExecuteScalar
                If res IsNot Nothing AndAlso Not DBNull.Value.Equals(res) Then
                    Dim keyID As Guid = New Guid(res.ToString)
                    cmd = New SqlCommand(String.Format(My.Resources.DBMigCommands.SysParamDataCreateValue, dbVersion, keyID.ToString), db)
                    cmd.ExecuteNonQuery()
                End If
            End If
            db.Close()
        End Using
    End Sub

End Module
