' Runs a database schema migration as a console program. Main gathers settings either from
' command-line switches (ReadArguments) or from a dialog, and fixes up the log and script paths.
' It then calls CheckAndMigrateDB to compare the version stored in the database with the newest
' version in the schema definition file. Only when that check returns 0 does Main run Workflow1
' with the shared Parameters object and, on success, store the new version. The module fields
' carry state between these steps, so the check must run before the version is written, and
' failures become reports from CreateErrorReport sent to the console and the log file.
Imports System.Activities
Imports System.Text
Imports Ixtelix.Core
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

Friend Module Main

  ''' <summary>
  ''' Settings shared by every method here and handed to the workflow; filled by ReadArguments or by
  ''' ParameterDialog.
  ''' </summary>
  Private _Parameters As Parameters
  ''' <summary>
  ''' Error text for a positional argument (missing file or wrong extension); Main prints it above
  ''' the parameter errors.
  ''' </summary>
  Private _ParameterErrorMsg As String

  ''' <summary>
  ''' Caption for message boxes; CheckAndMigrateDB replaces it with a title that includes the
  ''' database application name and version.
  ''' </summary>
  Private msgTitle As String = "DB-Migration"
  ''' <summary>
  ''' True when the settings came from the dialog; then Main keeps the console open after a
  ''' successful workflow instead of returning at once.
  ''' </summary>
  Private isManualStart As Boolean = False

  ''' <summary>
  ''' These three fields are set by CheckAndMigrateDB and read again by Main after the workflow to
  ''' write the new version, so they are only meaningful once that check has run.
  ''' </summary>
  Private sysDBInfo As SysDBInfo
  Private appId As String
  Private newShemaVersion As Integer

  ''' <summary>
  ''' Returns the process exit code: -1 on error, 0 after a successful workflow, 1 when the database
  ''' is already current, 2 when the user declined, 3 when the database is newer than the schema
  ''' file. The single-threaded apartment is needed for the WinForms dialog and message boxes.
  ''' </summary>
  <STAThread>
  Public Function Main(args() As String) As Integer

    ' Stays -1 unless a later step sets it, so any exception caught below reports failure.
    Dim exitCode As Integer = -1

    Try

      Win32.ConsoleTitle = "DB-Migration Tool"

      ' Arguments select unattended mode; with none, the parameter dialog collects the settings.
      If args.Length > 0 Then

        If Not ReadArguments(args) Then

          ' The key wait is skipped when -silent was given.
          Win32.ShowConsole()
          Console.WriteLine("Ein oder mehrere Parameter sind ungültig:")
          If Not String.IsNullOrWhiteSpace(_ParameterErrorMsg) Then Console.WriteLine(_ParameterErrorMsg)
          For Each errMsg In _Parameters.ErrorMsgs
            Console.WriteLine(String.Format("{0}: {1}", errMsg.Value.GetDisplayName, errMsg.Value.Message))
          Next
          Console.WriteLine("Drücke eine belibige Taste zum Beenden")
          If Not _Parameters.Silent Then Console.ReadKey()
          Return -1
        End If
      Else

        If _Parameters Is Nothing Then _Parameters = New Parameters

        Using dlg As New ParameterDialog
          dlg.Parameters = _Parameters
          ' Cancel ends the program with -1 before any log or database work.
          If dlg.ShowDialog = DialogResult.Cancel Then
            Return -1
          End If
        End Using

        isManualStart = True

      End If

      ' An empty path means the shared app-data folder plus a generated name. A path ending in
      ' .log or .txt is used as a file; anything else is treated as a folder, created if needed,
      ' with the generated name appended. For example, "-log:C:\Logs" with schema file Shop.dbdf
      ' becomes C:\Logs\Shop-Mig-<date>.log.
      If String.IsNullOrWhiteSpace(_Parameters.LogFilePath) Then
        _Parameters.LogFilePath = IO.Path.Combine(GetMigAppDataPath, GetLogfileName)
      Else
        If Not _Parameters.LogFilePath.EndsWith(".log") AndAlso
           Not _Parameters.LogFilePath.EndsWith(".txt") Then
          If Not IO.Directory.Exists(_Parameters.LogFilePath) Then
            IO.Directory.CreateDirectory(_Parameters.LogFilePath)
          End If
          _Parameters.LogFilePath = IO.Path.Combine(_Parameters.LogFilePath, GetLogfileName)
        End If
      End If

      ' The default script path sits in the same app-data folder as the default log.
      If String.IsNullOrWhiteSpace(_Parameters.SqlScriptFilePath) Then
        _Parameters.SqlScriptFilePath = IO.Path.Combine(GetMigAppDataPath, "DBMigration.sql")
      End If

      ' Removes an earlier log of the same name (same schema file, same day) so the file starts
      ' with this run's header.
      DeleteLogFile()

      LogFileWriter.Instance.Write(_Parameters.LogFilePath, GetAppInfo)

      exitCode = CheckAndMigrateDB()

      ' Nothing to migrate: the log written so far is deleted and the program ends at once,
      ' without the key prompt.
      If exitCode = 1 Then
        DeleteLogFile()
        Return exitCode
      ElseIf exitCode = 0 Then

        Win32.ShowConsole()
        Console.WriteLine("Workflow wird ausgeführt...")

        Try

          ' The workflow reads all settings through its "Params" argument.
          Dim workflowArgs As New Dictionary(Of String, Object) From {{"Params", _Parameters}}
          WorkflowInvoker.Invoke(New Workflow1, workflowArgs)

          ' Test runs, script generation and check-only runs leave the stored version untouched,
          ' so a later run still sees the database as needing migration.
          If Not _Parameters.IsTest AndAlso Not _Parameters.CreateScript AndAlso Not _Parameters.CheckOnly Then
            sysDBInfo.SetDBVersion(appId, newShemaVersion.ToString)
          End If

          exitCode = 0
          ' Unattended runs end here with 0; a manual start falls through to the key prompt so the
          ' user can open the log.
          If Not isManualStart Then Return exitCode

        Catch ex As Exception

          exitCode = -1

          Dim msg As String = CreateErrorReport("Workflow-Ausführung", ex)
          Console.WriteLine(msg)
          LogFileWriter.Instance.Write(_Parameters.LogFilePath, msg)

        Finally

          ' Closes a connection still open after the workflow, whether it succeeded or failed; the
          ' null-conditional operators make a missing DBInfo or connection skip the close.
          If _Parameters.DBInfo?.Connection?.State.HasFlag(ConnectionState.Open) Then
            _Parameters.DBInfo?.CloseConnection()
          End If

        End Try

        Console.WriteLine()
        Console.WriteLine("Workflow beendet.")

      End If

      ' Codes 2 and 3 also reach this point and show the prompt without having run the workflow.
      If Not _Parameters.Silent Then

        Win32.ShowConsole()

        If exitCode = -1 Then
          MessageBox.Show(String.Format(My.Resources.MsgDBMigError, _Parameters.LogFilePath), String.Concat(msgTitle, " - Error"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        Console.WriteLine()
        Console.WriteLine("Drücke die Taste L zum öffnen des Log-Files")
        ' The script file is offered only after a workflow run or a failure, and never for
        ' check-only runs.
        If exitCode <= 0 AndAlso Not _Parameters.CheckOnly Then
          Console.WriteLine("Drücke die Taste M zum öffnen des DBMigration-Files")
        End If
        Console.WriteLine("Drücke eine belibige Taste zum Beenden")

        Dim isFinished As Boolean = False
        ' L and M open the file with its associated program and keep waiting for another key; any
        ' other key ends the loop.
        While Not isFinished
          Dim keyInfo As ConsoleKeyInfo = Console.ReadKey()
          isFinished = True
          If keyInfo.KeyChar = "L"c OrElse keyInfo.KeyChar = "l"c Then
            If IO.File.Exists(_Parameters.LogFilePath) Then
              System.Diagnostics.Process.Start(_Parameters.LogFilePath)
            Else
              Console.WriteLine("Log-File nicht gefunden")
            End If
            isFinished = False
          End If
          If exitCode <= 0 AndAlso Not _Parameters.CheckOnly Then
            If keyInfo.KeyChar = "M"c OrElse keyInfo.KeyChar = "m"c Then
              If IO.File.Exists(_Parameters.SqlScriptFilePath) Then
                System.Diagnostics.Process.Start(_Parameters.SqlScriptFilePath)
              Else
                Console.WriteLine("DBMigration-File nicht gefunden")
              End If
              isFinished = False
            End If
          End If
        End While
      End If

    Catch ex As Exception

      ' Catches everything not handled in the steps above, including a non-numeric -timeout value
      ' that fails inside ReadArguments.
      exitCode = -1

      Dim msg As String = CreateErrorReport("Main", ex)
      ' A missing Parameters object means the failure happened before any settings existed, so the
      ' box is shown in that case.
      If _Parameters Is Nothing OrElse Not _Parameters.Silent Then
        MessageBox.Show(msg, "Error - Main", MessageBoxButtons.OK, MessageBoxIcon.Stop)
      End If
      Console.WriteLine(msg)
      LogFileWriter.Instance.Write(_Parameters.LogFilePath, msg)

    End Try

    Return exitCode

  End Function

  ''' <summary>
  ''' Decides whether migration may go ahead and returns the code Main acts on: 0 run the workflow,
  ''' 1 already current, 2 user declined, 3 database newer than the schema file. Any exception
  ''' returns -1 after being logged and, unless silent, shown.
  ''' </summary>
  Private Function CheckAndMigrateDB() As Integer

    Try

      ' Both checks throw so that the catch below logs them like any other failure.
      If Not IO.File.Exists(_Parameters.DBShemaFilePath) Then
        Throw New IO.FileNotFoundException("Schemafile konnte nicht gefunden werden.", _Parameters.DBShemaFilePath)
      End If

      If String.IsNullOrWhiteSpace(_Parameters.GetConnectionString) Then
        Throw New ArgumentException("Es muss eine Verbindung zu einer Datenbank angegeben werden!")
      End If

      Dim dbDef As New DBDefinitionFile(_Parameters.DBShemaFilePath)

      sysDBInfo = New SysDBInfo(_Parameters.ProviderName, _Parameters.ConnectionString)

      ' The product name from the definition file is the key under which the database stores its
      ' version.
      appId = dbDef.Product
      Dim dbAppName As String = appId & " - " & sysDBInfo.DBAppName & " (" & sysDBInfo.DBAppVersion & ")"

      Win32.ConsoleTitle = Win32.ConsoleTitle & " - " & dbAppName

      msgTitle = String.Format(My.Resources.MsgDBMigTitle, dbAppName)

      AnywhereDBHelper.FixAnyLogfile(sysDBInfo)

      ''Liest die Version aus der Logfile-Tabelle eines AppObjekt anhand der AppId
      ''Und gibt den versions-Eintrag zurück.

      Dim isNewDatabase As Boolean = False

      ' A stored value that does not convert to Integer throws and ends in the -1 path.
      Dim oldDBVersion As Integer = CInt(sysDBInfo.GetDBVersion(appId))
      _Parameters.OldDBVerNr = oldDBVersion

      ' The target is the number of the last version in the definition file; a negative number is
      ' treated as unreadable.
      newShemaVersion = dbDef.GetLastVersion.Number

      If newShemaVersion < 0 Then
        Throw New InvalidOperationException($"DB-Version aus Schemafile konnte nicht gelesen werden. Schemafile: {_Parameters.DBShemaFilePath}")
      End If

      ' With this flag, every version comparison is skipped and 0 lets the workflow run whatever
      ' the stored version is.
      If _Parameters.CheckDatabaseShema Then
        LogFileWriter.Instance.Write(_Parameters.LogFilePath, "ACHTUNG! Schema-Versionsprüfung wurde ignoriert!")
        Return 0 'OK
      End If

      If oldDBVersion = newShemaVersion Then

        Dim noMigMsg As String = "Die Datenbank ist breits auf dem neusten Stand. DB-Migration wird beendet."
        LogFileWriter.Instance.Write(_Parameters.LogFilePath, noMigMsg)
        Console.WriteLine(noMigMsg)

        Return 1 'exit with no error

      Else

        ' A stored version of 0 or less marks a new database, which is then treated as being at
        ' the first version of the definition file. For example, stored 0 with versions 1 to 5
        ' gives 1 <= 5 and returns 0 with no prompt.
        If oldDBVersion <= 0 Then

          isNewDatabase = True

          oldDBVersion = FirstVersionNumber(dbDef)

        End If

        ' Example: stored 3 with schema 5 asks the user to confirm a migration from 3 to 5; stored
        ' 7 with schema 5 takes the branch below and returns 3.
        If oldDBVersion <= newShemaVersion Then

          If isNewDatabase = False Then

            If Not _Parameters.Silent Then

              ' No is the default button, so pressing Enter declines.
              If MessageBox.Show(CreateMsg(sysDBInfo, oldDBVersion, newShemaVersion),
                             msgTitle, MessageBoxButtons.YesNo,
                             MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then

                Dim msgUserAbort As String = "DB-Migration wurde vom Benutzer abgebrochen."
                LogFileWriter.Instance.Write(_Parameters.LogFilePath, msgUserAbort)
                Console.WriteLine(msgUserAbort)
                Return 2 'user abort
              Else

                Return 0 ' OK

              End If

            Else

              Return 0 ' OK

            End If

          Else

            Return 0 ' OK

          End If

        ElseIf oldDBVersion > newShemaVersion Then

          If Not _Parameters.Silent Then
            MessageBox.Show(String.Format(My.Resources.MsgDBMigDBisNewer, newShemaVersion, oldDBVersion),
                            msgTitle, MessageBoxButtons.OK,
                            MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
          End If

          Return 3

        End If
      End If

      Return 1

    Catch ex As Exception

      Dim msg As String = CreateErrorReport("CheckAndMigrateDB", ex)
      LogFileWriter.Instance.Write(_Parameters.LogFilePath, msg)
      Console.WriteLine(msg)

      If Not _Parameters.Silent Then
        MessageBox.Show(msg, msgTitle & " - Error", MessageBoxButtons.OK,
                        MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      End If

      Return -1

    End Try

  End Function

  ''' <summary>
  ''' Looks up the version with the smallest number; returns -1 if no definition is given or the
  ''' lookup finds nothing.
  ''' </summary>
  Private Function FirstVersionNumber(dbdf As DBDefinitionFile) As Integer

    If dbdf Is Nothing Then Return -1

    Dim firstVersion As DBVersion = dbdf.Versions.ItemByNumber(dbdf.Versions.Min(Function(a) a.Number))
    If firstVersion Is Nothing Then Return -1

    Return firstVersion.Number

  End Function

  ''' <summary>
  ''' Both branches use the same resource text; the fourth value is the database file for the
  ''' Standart app type and the server name otherwise.
  ''' </summary>
  Private Function CreateMsg(sysDBinfo As SysDBInfo, oldDBVersion As Integer, shemaVersion As Integer) As String

    If sysDBinfo.DBAppType = DBAppType.Standart Then
      Return String.Format(My.Resources.MsgDBMigRequired, oldDBVersion, shemaVersion, sysDBinfo.DBName, sysDBinfo.DBFile)
    Else
      Return String.Format(My.Resources.MsgDBMigRequired, oldDBVersion, shemaVersion, sysDBinfo.DBName, sysDBinfo.DBServerName)
    End If

  End Function

  ''' <summary>
  ''' Deletes the file at the current log path if it exists; with an empty path it does nothing.
  ''' </summary>
  Private Sub DeleteLogFile()
    If Not String.IsNullOrWhiteSpace(_Parameters.LogFilePath) Then
      If IO.File.Exists(_Parameters.LogFilePath) Then
        IO.File.Delete(_Parameters.LogFilePath)
        Console.WriteLine("Log-File wurde gelöscht.")
      End If
    End If
  End Sub

  ''' <summary>
  ''' Builds a fresh Parameters object from the arguments and reports whether it passed its own
  ''' validation; Main calls it only when there is at least one argument.
  ''' </summary>
  Private Function ReadArguments(args() As String) As Boolean

    _Parameters = New Parameters
    _Parameters.EndEdit()

    If args Is Nothing OrElse args.Length = 0 Then Return False
    _Parameters.BeginEdit()

    For Each arg In args
      ' Switches start with "-" or "/". The key is searched from position 1, and the ElseIf chain
      ' stops at the first key found, so the order of the chain decides which key wins. The value
      ' is the text after the prefix character and key, e.g. "/db:Sales" gives Substring(4) =
      ' "Sales".
      If arg.StartsWith("-", StringComparison.OrdinalIgnoreCase) OrElse arg.StartsWith("/", StringComparison.OrdinalIgnoreCase) Then
        If arg.IndexOf("sqlsrv:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.SqlServer = arg.Substring("sqlsrv:".Length + 1)
        ElseIf arg.IndexOf("db:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.Database = arg.Substring("db:".Length + 1)
        ElseIf arg.IndexOf("uid:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.UserName = arg.Substring("uid:".Length + 1)
        ElseIf arg.IndexOf("pwd:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.Password = arg.Substring("pwd:".Length + 1)
        ElseIf arg.IndexOf("conn:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.ConnectionString = arg.Substring("conn:".Length + 1)
        ElseIf arg.IndexOf("trust", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.Trusted = True
        ElseIf arg.IndexOf("provider:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.Provider = arg.Substring("provider:".Length + 1)
        ElseIf arg.IndexOf("log:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.LogFilePath = arg.Substring("log:".Length + 1)
        ElseIf arg.IndexOf("script:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.SqlScriptFilePath = arg.Substring("script:".Length + 1)
          ' Giving a script path also switches on script creation.
          _Parameters.CreateScript = True
        ElseIf arg.IndexOf("chkshema", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.CheckDatabaseShema = True
        ElseIf arg.IndexOf("chkonly", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.CheckOnly = True
        ElseIf arg.IndexOf("createtbl", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.CreateTables = True
        ElseIf arg.IndexOf("relnocheck", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.RelNoCheck = True
        ElseIf arg.IndexOf("norel", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.NoRelations = True
        ElseIf arg.IndexOf("timeout:", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          ' CInt throws for a non-numeric value, and the exception reaches the catch in Main.
          _Parameters.CmdTimeout = CInt(arg.Substring("timeout:".Length + 1))
        ElseIf arg.IndexOf("fixRelData", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.FixRelationData = True
        ElseIf arg.IndexOf("silent", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.Silent = True
        ElseIf arg.IndexOf("test", 1, StringComparison.OrdinalIgnoreCase) > -1 Then
          _Parameters.IsTest = True
        End If
      Else
        ' Other arguments must be existing files; only a .dbdf file is taken as the schema
        ' definition.
        If IO.File.Exists(arg) Then
          Dim ext As String = IO.Path.GetExtension(arg)
          If String.Equals(ext, ".dbdf", StringComparison.CurrentCultureIgnoreCase) Then
            _Parameters.DBShemaFilePath = arg
          ElseIf String.Equals(ext, ".mga", StringComparison.CurrentCultureIgnoreCase) Then
            _ParameterErrorMsg = "Angeben einer Parameter-Datei wurde noch nicht implementiert!"
          Else
            _ParameterErrorMsg = $"Der angegebene Pfad ""{arg}"" hat eine falsche Dateiendung. Gültige Dateiendungen sind ""{".dbdf"}"" oder "".mga""."
          End If
        Else
          _ParameterErrorMsg = $"Der angegebene Pfad ""{arg}"" wurde nicht gefunden."
        End If
      End If
    Next

    _Parameters.EndEdit()

    ' The result comes from the object's validation; Main prints _ParameterErrorMsg together with
    ' those errors once this returns False.
    Return Not _Parameters.HasErrors

  End Function

  ''' <summary>
  ''' The name is the schema file name without extension plus "-Mig-" and the current date in
  ''' yyyy-MM-dd form, so each schema file gets one log name per day. Shop.dbdf gives
  ''' Shop-Mig-&lt;date&gt;.log; without a schema file the name starts with "DBMigration-".
  ''' </summary>
  Private Function GetLogfileName() As String
    If Not String.IsNullOrWhiteSpace(_Parameters.DBShemaFilePath) Then
      Return IO.Path.GetFileNameWithoutExtension(_Parameters.DBShemaFilePath) & "-Mig-" & DateTime.Now.ToString("yyyy-MM-dd") & ".log"
    End If
    Return "DBMigration-" & DateTime.Now.ToString("yyyy-MM-dd") & ".log"
  End Function

  ''' <summary>
  ''' Returns the folder for default logs and scripts under the machine-wide application data
  ''' folder, creating it on first use.
  ''' </summary>
  Private Function GetMigAppDataPath() As String

    Dim storeFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)

    storeFolder = IO.Path.Combine(storeFolder, "Ixtelix", "Tools", "DBMigLogs")

    If Not IO.Directory.Exists(storeFolder) Then
      IO.Directory.CreateDirectory(storeFolder)
    End If

    Return storeFolder

  End Function

  Friend Function GetAppInfo() As String

    Dim txtBuilder As New StringBuilder()

    Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly

    Dim asmName As Reflection.AssemblyName = asm.GetName()
    ' CodeBase is a file URI; stripping the scheme and turning slashes into backslashes gives a
    ' local path for FileVersionInfo.
    Dim fileVerInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(asm.CodeBase.Replace("file:///", "").Replace("/", "\"))
    ' Version.Parse throws if the file version is not a dotted number.
    Dim asmVersion As Version = Version.Parse(fileVerInfo.FileVersion)

    txtBuilder.AppendLine(asmName.Name)
    txtBuilder.AppendLine(fileVerInfo.LegalCopyright)
    txtBuilder.Append("Version ")
    txtBuilder.Append(asmVersion.ToString(3))
    txtBuilder.Append(" Build ")
    txtBuilder.AppendLine(asmVersion.Revision.ToString())
    txtBuilder.Append(StrDup(80, "-"c))

    Return txtBuilder.ToString()

  End Function

  ''' <summary>
  ''' The report has a one-line heading with the context name, then every exception in the
  ''' inner-exception chain, then the runtime diagnostics.
  ''' </summary>
  Private Function CreateErrorReport(context As String, ex As Exception) As String
    Dim sb As New System.Text.StringBuilder()

    sb.AppendLine($"Error ({context}): {ex.Message}")
    sb.AppendLine()

    AppendExceptionDetails(sb, ex)
    sb.AppendLine()
    AppendRuntimeDiagnostics(sb)

    Return sb.ToString()
  End Function

  ''' <summary>
  ''' Walks from the outer exception (index 0) through each InnerException. It also adds details for
  ''' load failures: the fusion log of a FileLoadException and every loader exception of a
  ''' ReflectionTypeLoadException.
  ''' </summary>
  Private Sub AppendExceptionDetails(sb As System.Text.StringBuilder, ex As Exception)
    Dim current As Exception = ex
    Dim index As Integer = 0

    While current IsNot Nothing
      sb.AppendLine($"Exception[{index}]: {current.GetType().FullName}")
      sb.AppendLine($"Message: {current.Message}")
      sb.AppendLine($"HResult: {current.HResult}")
      sb.AppendLine($"Source: {current.Source}")

      If current.TargetSite IsNot Nothing Then
        sb.AppendLine($"TargetSite: {current.TargetSite}")
      End If

      Dim fileLoadEx As IO.FileLoadException = TryCast(current, IO.FileLoadException)
      If fileLoadEx IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(fileLoadEx.FusionLog) Then
        sb.AppendLine("FusionLog:")
        sb.AppendLine(fileLoadEx.FusionLog)
      End If

      Dim reflectionEx As Reflection.ReflectionTypeLoadException = TryCast(current, Reflection.ReflectionTypeLoadException)
      If reflectionEx IsNot Nothing Then
        For i As Integer = 0 To reflectionEx.LoaderExceptions.Length - 1

          Dim loaderEx As Exception = reflectionEx.LoaderExceptions(i)
          If loaderEx IsNot Nothing Then
            sb.AppendLine($"LoaderException[{i}]: {loaderEx.GetType().FullName}: {loaderEx.Message}")
          End If

        Next
      End If

      sb.AppendLine("StackTrace:")
      sb.AppendLine(current.StackTrace)
      sb.AppendLine()

      current = current.InnerException
      index += 1

    End While
  End Sub

  ''' <summary>
  ''' Lists the working and base directories and the entry and executing assembly locations. Then it
  ''' lists the loaded assemblies, sorted by name ignoring case and filtered by IsRelevantAssembly.
  ''' </summary>
  Private Sub AppendRuntimeDiagnostics(sb As System.Text.StringBuilder)
    sb.AppendLine("Runtime:")
    sb.AppendLine($"Environment.CurrentDirectory: {Environment.CurrentDirectory}")
    sb.AppendLine($"AppDomain.BaseDirectory: {AppDomain.CurrentDomain.BaseDirectory}")
    sb.AppendLine($"EntryAssembly: {GetAssemblyLocation(System.Reflection.Assembly.GetEntryAssembly())}")
    sb.AppendLine($"ExecutingAssembly: {GetAssemblyLocation(System.Reflection.Assembly.GetExecutingAssembly())}")
    sb.AppendLine()
    sb.AppendLine("Loaded assemblies:")

    Dim assemblies As New List(Of System.Reflection.Assembly)(AppDomain.CurrentDomain.GetAssemblies())
    assemblies.Sort(Function(left, right) String.Compare(left.GetName().Name, right.GetName().Name, StringComparison.OrdinalIgnoreCase))

    For Each assemblyRef In assemblies
      Dim assemblyName = assemblyRef.GetName()
      If Not IsRelevantAssembly(assemblyName.Name) Then
        Continue For
      End If

      sb.AppendLine($"- {assemblyName.Name}, Version={assemblyName.Version}, Location={GetAssemblyLocation(assemblyRef)}")
    Next
  End Sub

  ''' <summary>
  ''' Keeps the report short by listing only assemblies whose names start with one of these
  ''' prefixes; empty names are skipped.
  ''' </summary>
  Private Function IsRelevantAssembly(name As String) As Boolean
    If String.IsNullOrWhiteSpace(name) Then
      Return False
    End If

    Return name.StartsWith("Ixtelix.", StringComparison.OrdinalIgnoreCase) OrElse
           name.StartsWith("DBMigration", StringComparison.OrdinalIgnoreCase) OrElse
           name.StartsWith("System.Activities", StringComparison.OrdinalIgnoreCase) OrElse
           name.StartsWith("System.Xaml", StringComparison.OrdinalIgnoreCase) OrElse
           name.StartsWith("Microsoft.Data.ConnectionUI", StringComparison.OrdinalIgnoreCase)
  End Function

  ''' <summary>
  ''' Dynamic assemblies have no file, and an assembly loaded without a file reports an empty
  ''' Location, so the full name is used for it. A NotSupportedException from these properties is
  ''' returned as text instead of breaking the report.
  ''' </summary>
  Private Function GetAssemblyLocation(assembly As System.Reflection.Assembly) As String
    If assembly Is Nothing Then
      Return "(keine)"
    End If
    Try
      If assembly.IsDynamic Then
        Return "(dynamisch)"
      ElseIf Not String.IsNullOrWhiteSpace(assembly.Location) Then
        Return assembly.Location
      Else
        Return assembly.FullName
      End If
    Catch ex As NotSupportedException
      Return $"(nicht unterstützt: {ex.Message})"
    End Try
  End Function

  ''' <summary>
  ''' Opens ParameterDesc.rtf from the folder of the running assembly; UriBuilder and
  ''' UnescapeDataString turn the CodeBase URI into a local path with escapes such as %20 decoded.
  ''' </summary>
  Friend Sub OpenDocumentation()

    Dim file As String = IO.Path.Combine(IO.Path.GetDirectoryName(Uri.UnescapeDataString(New UriBuilder(Reflection.Assembly.GetExecutingAssembly.CodeBase).Path)), "ParameterDesc.rtf")
    If IO.File.Exists(file) Then
      Process.Start(file)
    Else
      MessageBox.Show($"Die Datei ""{file}"" konnte nicht gefunden werden.",
                      "DB-Migration Tool Hilfe", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End If

  End Sub

End Module
