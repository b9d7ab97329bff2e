' Exports and imports the user-management tables behind a UserMngmtManager through the export and
' import services, blocking until each asynchronous run finishes. Both paths build a connection
' request from the manager's provider and connection string, then fill the request's table list
' through one shared helper. Export can limit the two group link tables to a single group. Import
' runs as an update load and then requeries the manager's tables so they show the imported rows.
Imports System.Threading
Imports Ixtelix.Data.Core
Imports Ixtelix.DBExpImp.Api
Imports Ixtelix.UserManagement.Api

Module DBExpImpHelper
    Public Sub StartExport(ByVal Manager As UserMngmtManager, ByVal ImpExpFilePath As String, ByVal SelectedGroup As UMGroup, ByVal IsFilteredByGrp As Boolean)
        Dim whereGrpToComd As String = Nothing
        Dim whereWinToGrp As String = Nothing
        ' Filters are set only when a group is selected and filtering is on; otherwise both stay
        ' Nothing and every row is exported. Single quotes are doubled, so a key O'Neil becomes
        ' 'O''Neil' inside the SQL literal.
        If SelectedGroup IsNot Nothing AndAlso IsFilteredByGrp Then
            whereGrpToComd = "GroupKey = '" & SelectedGroup.Key.ToString().Replace("'", "''") & "'"
            whereWinToGrp = "GroupKey = '" & SelectedGroup.Key.ToString().Replace("'", "''") & "'"
        End If

        Dim exportReq As New ExportRequest With {
            .Connection = CreateConnectionRequest(Manager),
            .OutputFilePath = ImpExpFilePath,
            .Header = CreateExportHeader()
        }
        AddUserManagementTables(exportReq.Tables, whereGrpToComd, whereWinToGrp, True)

        Dim svc As New ExportService
        ' Blocks the calling thread until the export ends, with no progress callback and no way to
        ' cancel.
        svc.ExecuteAsync(exportReq, Nothing, CancellationToken.None).GetAwaiter().GetResult()
    End Sub

    Public Sub StartImport(ByVal Manager As UserMngmtManager, ByVal ImpExpFilePath As String)
        Dim importReq As New ImportRequest With {
            .Connection = CreateConnectionRequest(Manager),
            .InputFilePath = ImpExpFilePath,
            .LoadType = LoadType.Update
        }
        ' No filters, and includeTabs is False, so tblUMTabs is left out of the import request.
        AddUserManagementTables(importReq.Tables, Nothing, Nothing, False)

        Dim svc As New ImportService
        svc.ExecuteAsync(importReq, Nothing, CancellationToken.None).GetAwaiter().GetResult()

        'Reload tables
        Manager.UMCommands.Requery()
        ' tblUMTabs has no requery here, matching its absence from the import list.
        Manager.UMGroups.Requery()
        Manager.UMGroupsToCommands.Requery()
        Manager.UMWindows.Requery()
        Manager.UMWindowsToGroups.Requery()
        Manager.UMWindowsToModules.Requery()
    End Sub

    Private Function CreateConnectionRequest(ByVal Manager As UserMngmtManager) As DbConnectionRequest
        If Manager Is Nothing Then Throw New ArgumentNullException(NameOf(Manager))
        Return New DbConnectionRequest(
            DbProviderExtensions.CreateDbConnection(Manager.ProviderName, Manager.ConnectionString),
            GetDataBaseType(Manager.ProviderName),
            Manager.ProviderName
        )
    End Function

    ''' <summary>
    ''' Only ODBC (e.g. MySQL) and SQL Server are supported; any other provider throws.
    ''' </summary>
    Private Function GetDataBaseType(ByVal [provider] As ProviderName) As DataBaseType
        Select Case [provider]
            Case ProviderName.Odbc : Return DataBaseType.Odbc
            Case ProviderName.Sql : Return DataBaseType.MSSqlServer
            Case Else
                Throw New InvalidOperationException("Der Datenbankprovider wird vom UserManagement-Import/-Export nicht unterstützt.")
        End Select
    End Function

    Private Function CreateExportHeader() As DumpHeaderRequest
        Return New DumpHeaderRequest With {
            .ExportDate = Date.Now
        }
    End Function


    ''' <summary>
    ''' Tables are added in this order: commands and groups before their link table, and windows
    ''' before theirs. Only the two link tables accept a filter string.
    ''' </summary>
    Private Sub AddUserManagementTables(ByVal tables As IList(Of TableInfo), Optional ByVal WhereGrpToComd As String = Nothing, Optional ByVal WhereWinToGrp As String = Nothing, Optional ByVal includeTabs As Boolean = True)
        tables.Add(New TableInfo("tblUMCommands", Nothing))
        tables.Add(New TableInfo("tblUMGroups", Nothing))
        tables.Add(New TableInfo("tblUMGroupsToCommands", WhereGrpToComd))
        If includeTabs Then
            tables.Add(New TableInfo("tblUMTabs", Nothing))
        End If
        tables.Add(New TableInfo("tblUMWindows", Nothing))
        tables.Add(New TableInfo("tblUMWindowsToGroups", WhereWinToGrp))
        tables.Add(New TableInfo("tblUMWindowsToModules", Nothing))
    End Sub

End Module
