Imports Ixtelix.DBExpImp.Api

''' <summary>
''' What the confirmation window shows before an import: the dump header, the load type, the
''' targets and the caller's notes and warnings.
''' </summary>
Public NotInheritable Class ImportConfirmationModel
    Public Property Header As DumpHeader
    Public Property LoadType As LoadType
    Public Property TargetDescription As String
    Public Property RequiresExplicitConfirmation As Boolean
    ''' <summary>
    ''' Nothing hides the integrity options of the window.
    ''' </summary>
    Public Property IntegrityCheck As ImportIntegrityCheckOptions
    Public ReadOnly Property Information As New List(Of String)
    Public ReadOnly Property Warnings As New List(Of String)
    Public ReadOnly Property TargetPaths As New List(Of ImportTargetPath)
End Class
