' Declares the arguments of a workflow activity: two DBVersion inputs and Parameters come in;
' three counts, a Boolean flag and two DiffInfo values go out.
Imports System.Activities
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema
Imports DBMigration.SqlScriptGenerator

<System.Runtime.InteropServices.ComVisible(False)>
Partial Public Class CheckDBShema
    Inherits Activity

    ''' <summary>
    ''' RequiredArgument makes workflow validation reject the activity if this input is left
    ''' unbound.
    ''' </summary>
    <RequiredArgument>
    Public Property NewVersion As InArgument(Of Ixtelix.Entity.DBShema.DBVersion)
    ''' <summary>
    ''' Lacking RequiredArgument, this input may stay unbound.
    ''' </summary>
    Public Property OldVersion As InArgument(Of Ixtelix.Entity.DBShema.DBVersion)
    <RequiredArgument>
    Public Property Params As InArgument(Of Parameters)
    Public Property Log As ActivityAction(Of Integer, String, Ixtelix.Entity.DBShema.Table, Ixtelix.Entity.DBShema.Table)
    Public Property CountNoChanges As OutArgument(Of Integer)
    Public Property CountChanges As OutArgument(Of Integer)
    Public Property CountMissing As OutArgument(Of Integer)
    Public Property TableStructureChanged As OutArgument(Of Boolean)
    Public Property PrimaryKeyStatus As OutArgument(Of DiffInfo)
    Public Property UniqueKeyStatus As OutArgument(Of DiffInfo)

End Class
