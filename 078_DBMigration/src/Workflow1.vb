Imports System.Activities
Imports System.Activities.Statements
Imports Ixtelix.Entity.DBShema

''' <summary>
''' Der Migrations-Workflow: liest die neue und die alte Version, prüft das Schema (CheckDBShema)
''' und führt die Migration aus, ausser es wird nur geprüft (-chkonly).
''' </summary>
Public Class Workflow1
  Inherits Activity

  Public Property Params As InArgument(Of Parameters)

  Public Sub New()
    ' The body is built by CreateBody when the runtime needs the implementation, not in the
    ' constructor.
    Implementation = AddressOf CreateBody
  End Sub

  Private Function CreateBody() As Activity
    ' Both variables belong to the Sequence and must be added to its Variables before the
    ' activities that read or assign them run.
    Dim newVer As New Variable(Of DBVersion)("newVer")
    Dim oldVer As New Variable(Of DBVersion)("oldVer")

    ' InvokeMethod calls the shared Migration.Migrate. Its parameters are positional and must be
    ' added in the order newVer, oldVer, params to match Migrate's signature.
    Dim migrate As New InvokeMethod With {.TargetType = GetType(Migration), .MethodName = NameOf(Migration.Migrate)}
    migrate.Parameters.Add(New InArgument(Of DBVersion)(newVer))
    migrate.Parameters.Add(New InArgument(Of DBVersion)(oldVer))
    migrate.Parameters.Add(New InArgument(Of Parameters)(Function(ctx) Params.Get(ctx)))

    Dim body As New Sequence()
    body.Variables.Add(newVer)
    body.Variables.Add(oldVer)
    body.Activities.Add(New Assign(Of DBVersion) With {.To = New OutArgument(Of DBVersion)(newVer), .Value = New InArgument(Of DBVersion)(Function(ctx) Migration.GetNewVersion(Params.Get(ctx)))})
    ' For a new database GetOldVersion returns Nothing, and the check and the migration both
    ' accept that.
    body.Activities.Add(New Assign(Of DBVersion) With {.To = New OutArgument(Of DBVersion)(oldVer), .Value = New InArgument(Of DBVersion)(Function(ctx) Migration.GetOldVersion(Params.Get(ctx)))})
    ' The check's out-arguments are not bound here, so its counts and key statuses only reach the
    ' log.
    body.Activities.Add(New CheckDBShema With {.NewVersion = New InArgument(Of DBVersion)(newVer), .OldVersion = New InArgument(Of DBVersion)(oldVer), .Params = New InArgument(Of Parameters)(Function(ctx) Params.Get(ctx))})
    ' The If has no Else: with CheckOnly the run ends after the check, and no script is written or
    ' executed.
    body.Activities.Add(New [If](New InArgument(Of Boolean)(Function(ctx) Not Params.Get(ctx).CheckOnly)) With {.Then = migrate})
    Return body
  End Function

End Class
