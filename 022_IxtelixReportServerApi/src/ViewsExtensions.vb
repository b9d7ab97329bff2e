Imports System.Data.Common
Imports Ixtelix.Data.Info
Imports Ixtelix.Data.Core
Imports Ixtelix.Core

Friend Module ViewsExtensions

  <Runtime.CompilerServices.Extension>
  Public Sub CreateSqlViews(views As Views)
    If views Is Nothing Then
      Throw New ArgumentNullException(NameOf(views))
    End If

    If views.Count = 0 Then Return

    ' On servers without a built-in TRIM, the helper function is created once per call. A
    ' failure here is ignored, and the views are still processed.
    If Not views.Manager.RepDataDBInfo.DBAppVersion.TrimFunctionPresent Then
      Try
        views.Manager.RepDataDBInfo.ExecuteSql(RptSrvSqlStrings.CreateTrimFunction)
      Catch ex As Exception
      End Try
    End If

    For Each view As View In views
      view.CreateUpdateSqlView()
    Next
  End Sub

  <Runtime.CompilerServices.Extension>
  Public Function CreateUpdateSqlView(view As View) As Boolean
    If view Is Nothing Then
      Throw New ArgumentNullException(NameOf(view))
    End If

    If Not view.Manager.RepDataDBInfo.ConnectionIsValid Then Return False

    Dim dbInfo As DatabaseInfo = view.Manager.RepDataDBInfo

    'Ansichten erstellen/aktualisieren
    Try
      If dbInfo.ExistsView(view.Name, True) Then
        Dim sql As String = view.CreateViewStatement(True)
        dbInfo.ExecuteSql(sql)
      Else
        Dim sql As String = view.CreateViewStatement(False)
        dbInfo.ExecuteSql(sql)
      End If
    Catch ex As Exception
      Return False
    End Try

    ' A True result means the statement ran and was committed. Errors inside ExecuteSql are rolled
    ' back there and passed on, so False means the connection was invalid or the statement failed.
    Return True
  End Function

  <Runtime.CompilerServices.Extension>
  Private Sub ExecuteSql(dbInfo As DatabaseInfo, sql As String)

    ' Each statement runs in its own transaction, and any failure rolls it back.
    dbInfo.BeginTransaction()
    Try
      Using cmd As DbCommand = dbInfo.Provider.CreateDbCommand(dbInfo.Connection)
        cmd.Transaction = dbInfo.Transaction
        cmd.CommandType = CommandType.Text
        cmd.CommandText = sql
        cmd.ExecuteNonQuery()
      End Using
      dbInfo.CommitTransaction()
    Catch ex As Exception
      dbInfo.RollbackTransaction()
      Throw
    End Try

  End Sub

  <Runtime.CompilerServices.Extension>
  Private Function CreateViewStatement(view As View, update As Boolean) As String
    If view Is Nothing Then
      Throw New ArgumentNullException(NameOf(view))
    End If

    Dim sb = New System.Text.StringBuilder
    If update Then
      sb.Append("ALTER ")
    Else
      sb.Append("CREATE ")
    End If
    sb.Append("VIEW ")
    sb.AppendLine(view.Name.AddBrackets("["c, "]"c))
    sb.AppendLine("AS")
    sb.Append(view.Statement)

    If Not view.Manager.RepDataDBInfo.DBAppVersion.TrimFunctionPresent Then
      ' On older servers, every "TRIM" in the statement text, except LTRIM and RTRIM, is redirected
      ' to the dbo.TRIM helper. The replacement is plain, case-sensitive text substitution.
      sb.Replace("TRIM", "dbo.TRIM")
      sb.Replace("Ldbo.TRIM", "LTRIM").Replace("Rdbo.TRIM", "RTRIM")
    End If

    Return sb.ToString
  End Function

  ''' <summary>
  ''' Prüft ob die TRIM-Funktion vorhanden ist
  ''' </summary>
  ''' <remarks>
  ''' Die TRIM-Funktion ist erst ab Server 2017 (Version 14) vorhanden, es wird deshalb nur die Version des
  ''' Servers (DBAppVersion) berücksichtigt.
  ''' </remarks>
  <Runtime.CompilerServices.Extension>
  Private Function TrimFunctionPresent(serverProductVersion As String) As Boolean
    ' Only the first dotted part counts: "14.0.1000.169" gives 14 and so True, while
    ' "13.0.5026.0" gives 13 and so False.
    If String.IsNullOrEmpty(serverProductVersion) Then Return False
    Dim arrVersion = serverProductVersion.Split(New String() {"."}, StringSplitOptions.None)
    If arrVersion.Length = 0 Then Return False
    Return CInt(arrVersion(0)) >= 14
  End Function

End Module
