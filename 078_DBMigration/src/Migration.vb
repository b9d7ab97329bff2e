Imports System.IO
Imports System.Text
Imports DBMigration.SqlScriptGenerator
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

''' <summary>
''' Was der Workflow tut: die Versionen lesen, die Tabellen mit der alten Version und der Datenbank
''' vergleichen, das SQL-Skript schreiben und ausführen.
''' </summary>
Public Module Migration

  ''' <summary>
  ''' Zustand einer Tabelle der neuen Version gegenüber alter Version und Datenbank.
  ''' </summary>
  Public Enum TableState
    NoChanges
    ''' <summary>Neu in dieser Version (oder für eine neue Datenbank): wird angelegt.</summary>
    [New]
    ''' <summary>Spalten oder Schlüssel geändert: wird über eine temporäre Tabelle umgebaut.</summary>
    Changed
    ''' <summary>Gehört zur alten Version, fehlt aber in der Datenbank: mit -createtbl angelegt.</summary>
    Missing
    ''' <summary>In dieser Version gelöscht und noch in der Datenbank: wird gelöscht.</summary>
    Deleted
  End Enum

  ''' <summary>
  ''' Alle Tabellen der neuesten Version (die gelöschten mit Deleted).
  ''' </summary>
  Public Function GetNewVersion(params As Parameters) As DBVersion
    Return params.DBDefinition.GetLastVersion().View(False)
  End Function

  ''' <summary>
  ''' Alle Tabellen der Version, die in der Datenbank steht; Nothing für eine neue Datenbank.
  ''' </summary>
  Public Function GetOldVersion(params As Parameters) As DBVersion
    If params.OldDBVerNr <= 0 Then Return Nothing
    Return params.DBDefinition.Versions.ItemByNumber(params.OldDBVerNr)?.View(False)
  End Function

  Public Function GetTableState(newTbl As Table, oldVer As DBVersion, params As Parameters) As TableState
    Dim oldTbl As Table = oldVer?.Tables.ItemById(newTbl.Id)
    Dim exists As Boolean = params.DBInfo.ExistsTable(If(oldTbl, newTbl).Name)
    If newTbl.Deleted Then Return If(exists, TableState.Deleted, TableState.NoChanges)
    If oldTbl Is Nothing OrElse oldTbl.Deleted Then Return If(exists, TableState.NoChanges, TableState.New)
    If Not exists Then Return TableState.Missing
    Return If(CheckSchema.CheckTable(newTbl, oldTbl).HasDiff, TableState.Changed, TableState.NoChanges)
  End Function

  ''' <summary>
  ''' Schreibt das Skript der Migration und führt es aus (ausser mit -script: oder -chkonly; mit
  ''' -test wird es zurückgenommen). Mit -fixRelData werden danach verwaiste Daten korrigiert.
  ''' </summary>
  Public Sub Migrate(newVer As DBVersion, oldVer As DBVersion, params As Parameters)
    Const appType As DBAppType = DBAppType.MSSql
    Dim dbInfo As DatabaseInfo = params.DBInfo
    Dim script As New StringBuilder()
    Dim addRelations As New List(Of Relation)

    For Each newTbl As Table In newVer.Tables
      Dim oldTbl As Table = oldVer?.Tables.ItemById(newTbl.Id)
      Dim state As TableState = GetTableState(newTbl, oldVer, params)
      Select Case state
        Case TableState.New, TableState.Missing
          If state = TableState.Missing AndAlso Not params.CreateTables Then
            Log(params, $"Tabelle {newTbl.Name} fehlt in der Datenbank (anlegen mit -createtbl).")
            Continue For
          End If
          AddBatch(script, newTbl.SqlCreateTable(True, appType))
          addRelations.AddRange(newTbl.GetRelations(True))
        Case TableState.Changed
          AddBatch(script, newTbl.SqlUpdateTable(oldTbl, params.NoRelations, False, dbInfo, appType))
        Case TableState.Deleted
          AddBatch(script, (If(oldTbl, newTbl)).SqlDropTable(appType))
        Case TableState.NoChanges
          If Not newTbl.Deleted AndAlso dbInfo.ExistsTable(newTbl.Name) Then
            AddBatch(script, newTbl.SqlUpdatePkAndUk(dbInfo, appType))
            Dim dbKeys As List(Of String) = dbInfo.GetForeignKeys(newTbl.Name).Select(Function(fk) fk.Name).ToList()
            addRelations.AddRange(newTbl.GetRelations(True).Where(Function(rel) Not dbKeys.Contains(rel.Name, StringComparer.OrdinalIgnoreCase)))
          End If
      End Select
      If state <> TableState.NoChanges Then Log(params, $"{state}: {newTbl.Name}")
    Next
    If Not params.NoRelations Then
      For Each rel As Relation In addRelations
        AddBatch(script, rel.SqlCreateRelation(appType, params.RelNoCheck))
      Next
    End If

    File.WriteAllText(params.SqlScriptFilePath, script.ToString(), Encoding.UTF8)
    Log(params, "SQL-Skript geschrieben: " & params.SqlScriptFilePath)
    If params.CreateScript Then Return

    Using exec As New ExecuteSqlScript(dbInfo, params.SqlScriptFilePath) With {.CommandTimeout = params.CmdTimeout}
      If Not exec.Run(params.IsTest) Then Throw New InvalidOperationException(exec.ErrText, exec.ExecException)
      Log(params, $"SQL-Skript ausgeführt{If(params.IsTest, " und zurückgenommen (Test)", "")}.")
    End Using

    If params.FixRelationData Then
      Dim repairScript As String = Path.Combine(Path.GetDirectoryName(params.SqlScriptFilePath), "RepairRelationData.sql")
      params.DBDefinition.RepairRelationData(dbInfo, repairScript, params.ProviderName, params.ConnectionString)
      Log(params, "Verwaiste Fremdschlüssel-Daten korrigiert.")
    End If
  End Sub

  Private Sub AddBatch(script As StringBuilder, sql As String)
    If String.IsNullOrWhiteSpace(sql) Then Return
    script.AppendLine(sql)
    script.AppendLine("GO")
  End Sub

  Friend Sub Log(params As Parameters, text As String)
    Console.WriteLine(text)
    LogFileWriter.Instance.Write(params.LogFilePath, text)
  End Sub

End Module
