Imports System.Runtime.CompilerServices

''' <summary>
''' Holds target-database facts beside DumpTable and DumpColumn objects without adding fields to
''' them.
''' </summary>
Friend Module TargetDatabaseState

    ''' <summary>
    ''' ConditionalWeakTable keys by object identity and does not keep keys alive. An entry
    ''' disappears once its table or column is collected.
    ''' </summary>
    Private ReadOnly tableInfos As New ConditionalWeakTable(Of DumpTable, TargetTableInfo)
    Private ReadOnly columnInfos As New ConditionalWeakTable(Of DumpColumn, TargetColumnInfo)

    ''' <summary>
    ''' Checks if the table exists in target database
    ''' </summary>
    ''' <param name="dumpTable">dump table</param>
    <Extension()>
    Friend Function ExistsInTargetDatabase(dumpTable As DumpTable) As Boolean

        If dumpTable Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpTable))
        End If
        ' An unset table reports False, because a new TargetTableInfo starts with False.
        Return GetTableInfo(dumpTable).ExistsInTargetDatabase
    End Function

    ''' <summary>
    ''' Sets the table exists in target database
    ''' </summary>
    ''' <param name="dumpTable">dump table</param>
    ''' <param name="value">value to set</param>
    Friend Sub SetExistsInTargetDatabase(dumpTable As DumpTable, value As Boolean)

        If dumpTable Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpTable))
        End If
        GetTableInfo(dumpTable).ExistsInTargetDatabase = value
    End Sub
    ''' <summary>
    ''' Checks if the column exists in target database
    ''' </summary>
    ''' <param name="dumpColumn">dump column</param>
    <Extension()>
    Friend Function ExistsInTargetDatabase(dumpColumn As DumpColumn) As Boolean

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        ' An unset column reports True, the TargetColumnInfo default, unlike tables.
        Return GetColumnInfo(dumpColumn).ExistsInTargetDatabase
    End Function

    ''' <summary>
    ''' Set the column exists in target database
    ''' </summary>
    ''' <param name="dumpColumn">dump column</param>
    ''' <param name="value">value to set</param>
    Friend Sub SetExistsInTargetDatabase(dumpColumn As DumpColumn, value As Boolean)

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        GetColumnInfo(dumpColumn).ExistsInTargetDatabase = value
    End Sub

    ''' <summary>
    ''' Checks if the column allows null in target database
    ''' </summary>
    ''' <param name="dumpColumn">dump column</param>
    Friend Function AllowsTargetNull(dumpColumn As DumpColumn) As Boolean

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        ' Defaults to True when never set.
        Return GetColumnInfo(dumpColumn).AllowsTargetNull
    End Function

    ''' <summary>
    ''' Set the column allows null in target database
    ''' </summary>
    ''' <param name="dumpColumn">dump column</param>
    ''' <param name="value">value to set</param>
    Friend Sub SetAllowsTargetNull(dumpColumn As DumpColumn, value As Boolean)

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        GetColumnInfo(dumpColumn).AllowsTargetNull = value
    End Sub
    ''' <summary>
    ''' Returns Nothing until UpdateTargetInfo has run for a column that exists in the target.
    ''' </summary>
    Friend Function GetTargetParameterName(dumpColumn As DumpColumn) As String

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        Return GetColumnInfo(dumpColumn).ParameterName
    End Function

    Friend Sub SetTargetParameterName(dumpColumn As DumpColumn, value As String)

        If dumpColumn Is Nothing Then
            Throw New ArgumentNullException(NameOf(dumpColumn))
        End If
        GetColumnInfo(dumpColumn).ParameterName = value
    End Sub

    Private Function GetTableInfo(dumpTable As DumpTable) As TargetTableInfo

        ' GetValue creates and stores a default entry on first access. Reads therefore also
        ' add entries, and concurrent callers get the same instance.
        Return tableInfos.GetValue(dumpTable, Function(ignoredTable) New TargetTableInfo())

    End Function

    Private Function GetColumnInfo(dumpColumn As DumpColumn) As TargetColumnInfo

        Return columnInfos.GetValue(dumpColumn, Function(ignoredColumn) New TargetColumnInfo())

    End Function

    Private NotInheritable Class TargetTableInfo

        Public Property ExistsInTargetDatabase As Boolean

    End Class

    Private NotInheritable Class TargetColumnInfo

        ''' <summary>
        ''' Columns are assumed present and nullable until the target schema says otherwise.
        ''' </summary>
        Public Property ExistsInTargetDatabase As Boolean = True
        Public Property AllowsTargetNull As Boolean = True
        Public Property ParameterName As String

    End Class

End Module
