Imports System.Activities
Imports System.Activities.Expressions
Imports DBMigration.SqlScriptGenerator
Imports Ixtelix.Entity.DBShema

Partial Public Class CheckDBShema

  ''' <summary>
  ''' Die Aktivität besteht aus einem Schritt, der ihre Argumente übernimmt und ihre Ergebnisse setzt.
  ''' </summary>
  Public Sub New()
    ' Each ArgumentValue or ArgumentReference binds the inner step's argument to this activity's
    ' argument with the same name through NameOf. In-arguments pass values down, and out-arguments
    ' write the step's results back, so the names on both classes must stay identical.
    Implementation = Function() New CheckDBShemaStep With {
      .NewVersion = New InArgument(Of DBVersion)(New ArgumentValue(Of DBVersion)(NameOf(NewVersion))),
      .OldVersion = New InArgument(Of DBVersion)(New ArgumentValue(Of DBVersion)(NameOf(OldVersion))),
      .Params = New InArgument(Of Parameters)(New ArgumentValue(Of Parameters)(NameOf(Params))),
      .CountNoChanges = New OutArgument(Of Integer)(New ArgumentReference(Of Integer)(NameOf(CountNoChanges))),
      .CountChanges = New OutArgument(Of Integer)(New ArgumentReference(Of Integer)(NameOf(CountChanges))),
      .CountMissing = New OutArgument(Of Integer)(New ArgumentReference(Of Integer)(NameOf(CountMissing))),
      .TableStructureChanged = New OutArgument(Of Boolean)(New ArgumentReference(Of Boolean)(NameOf(TableStructureChanged))),
      .PrimaryKeyStatus = New OutArgument(Of DiffInfo)(New ArgumentReference(Of DiffInfo)(NameOf(PrimaryKeyStatus))),
      .UniqueKeyStatus = New OutArgument(Of DiffInfo)(New ArgumentReference(Of DiffInfo)(NameOf(UniqueKeyStatus)))}
  End Sub

End Class

''' <summary>
''' Vergleicht jede Tabelle der neuen Version mit der alten Version (gleiche Id) und der Datenbank,
''' protokolliert die Abweichungen und zählt sie.
''' </summary>
Friend Class CheckDBShemaStep
  Inherits CodeActivity

  Public Property NewVersion As InArgument(Of DBVersion)
  Public Property OldVersion As InArgument(Of DBVersion)
  Public Property Params As InArgument(Of Parameters)
  Public Property CountNoChanges As OutArgument(Of Integer)
  Public Property CountChanges As OutArgument(Of Integer)
  Public Property CountMissing As OutArgument(Of Integer)
  Public Property TableStructureChanged As OutArgument(Of Boolean)
  Public Property PrimaryKeyStatus As OutArgument(Of DiffInfo)
  Public Property UniqueKeyStatus As OutArgument(Of DiffInfo)

  Protected Overrides Sub Execute(context As CodeActivityContext)
    Dim newVer As DBVersion = NewVersion.Get(context)
    Dim oldVer As DBVersion = OldVersion.Get(context)
    Dim prm As Parameters = Params.Get(context)
    Dim noChanges, changes, missing As Integer
    ' Both key statuses start at None and change only when a Changed table reports a key
    ' difference. If several tables do, the last one in table order replaces the earlier ones.
    Dim pkStatus As New DiffInfo(DiffStatus.None)
    Dim ukStatus As New DiffInfo(DiffStatus.None)

    ' newVer must not be Nothing. oldVer may be Nothing for a new database, and then oldTbl is
    ' Nothing too.
    For Each newTbl As Table In newVer.Tables
      Dim oldTbl As Table = If(oldVer IsNot Nothing, oldVer.Tables.ItemById(newTbl.Id), Nothing)
      Dim state As Migration.TableState = Migration.GetTableState(newTbl, oldVer, prm)
      Select Case state
        Case Migration.TableState.NoChanges : noChanges += 1
        ' New and Missing tables are counted together as missing, and Deleted falls into Else and
        ' counts as a change. Example: one unchanged, one new and one deleted table give noChanges
        ' 1, missing 1 and changes 1.
        Case Migration.TableState.New, Migration.TableState.Missing : missing += 1
        Case Else : changes += 1
      End Select
      ' GetTableState already compared the schema. The comparison runs again here only for Changed
      ' tables, to get the individual differences for the log and the key statuses.
      If state = Migration.TableState.Changed Then
        Dim diffList As ShemaDiffList = CheckSchema.CheckTable(newTbl, oldTbl)
        For Each diff As DiffInfo In diffList
          Migration.Log(prm, $"{newTbl.Name}: {diff}")
        Next
        If diffList.PrimaryKeyStatus.DiffStatus <> DiffStatus.None Then pkStatus = diffList.PrimaryKeyStatus
        If diffList.UniqueKeyStatus.DiffStatus <> DiffStatus.None Then ukStatus = diffList.UniqueKeyStatus
      End If
    Next
    Migration.Log(prm, $"Tabellen unverändert: {noChanges}, geändert: {changes}, fehlend: {missing}")

    CountNoChanges.Set(context, noChanges)
    CountChanges.Set(context, changes)
    CountMissing.Set(context, missing)
    ' This is true as soon as any table was Changed or Deleted, because both increment changes.
    TableStructureChanged.Set(context, changes > 0)
    PrimaryKeyStatus.Set(context, pkStatus)
    UniqueKeyStatus.Set(context, ukStatus)
  End Sub

End Class
