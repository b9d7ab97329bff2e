' Extension helpers that load the rows for a table-driven parameter combo box from the report data
' database and test its statement. GetItemsSource and TestSqlString both take the statement from
' CreateSqlString and the bound values from GetParameters, which turns each ParamDetSelection
' naming a known manager variable into a DbParameter. Provider and connection string come from the
' parameter's Manager, so its report data settings must be filled before either runs. The other
' functions map ParCrType values to a DbType, parse raw values into them and recognise "@"
' variable names.
Imports System.Data.Common
Imports Ixtelix.Data.Core

Friend Module ParameterExtensions

  Public Const cDISPLAYMEMBERPATH As String = "DisplayMember"           'Stores the Display Member Path for Table Selection ComboBoxes
  Public Const cSELECTEDVALUEPATH As String = "ValueMember"        'Stores the Selected Value Path for Table Selection ComboBoxes

  <Runtime.CompilerServices.Extension>
  Public Function GetItemsSource(parameter As Parameter) As DataTable
    If parameter Is Nothing Then
      Throw New ArgumentNullException(NameOf(parameter))
    End If

    If parameter.ParameterType Is Nothing Then Return Nothing
    If parameter.ParameterDetails.Count = 0 Then Return Nothing

    Dim itemsSource As DataTable = Nothing

    Try
      Select Case parameter.ParameterType.ParType
        Case ParType.TableComboBox, ParType.ChkTableComboBox
          Dim provider As ProviderName = parameter.Manager.RepDataProviderName
          ' A provider value of 0 means none was set; this exception is caught below and rethrown
          ' wrapped, like every other failure inside the Try.
          If provider = 0 Then
            Throw New InvalidOperationException("Es wurde kein Provider angegeben.")
          End If
          Dim connStr As String = parameter.Manager.RepDataConnectionString

          Using da As DbDataAdapter = provider.CreateDbDataAdapter

            Using conn As DbConnection = provider.CreateDbConnection(connStr), cmd As DbCommand = provider.CreateDbCommand(conn)
            cmd.CommandType = CommandType.Text
            cmd.CommandText = CreateSqlString(parameter)
            da.SelectCommand = cmd
            da.AcceptChangesDuringFill = True

            ' Parameters übergeben
            For Each cmdParam As DbParameter In GetParameters(parameter, provider)
              da.SelectCommand.Parameters.Add(cmdParam)
            Next cmdParam

            ' The invariant locale keeps sorting and filtering on this table independent of the
            ' user's culture.
            itemsSource = New DataTable With {.TableName = "ItemsSource", .Locale = Globalization.CultureInfo.InvariantCulture}

            ' Fill opens the still closed connection itself and closes it again when done.
            da.Fill(itemsSource)
            End Using
          End Using
      End Select
    Catch ex As Exception
      ' Only failures inside the Try are wrapped; the ArgumentNullException above reaches the
      ' caller unchanged.
      Throw New InvalidOperationException($"GetItemsSource - Fehler beim erstellen der ItemsSource.", ex)
    End Try
    Return itemsSource
  End Function

  ''' <summary>
  ''' Builds one DbParameter per ParamDetSelection of the parameter's ParameterDetail, in selection
  ''' order; a failing guard below yields an empty list rather than Nothing, so callers can
  ''' enumerate the result directly.
  ''' </summary>
  Private Function GetParameters(parameter As Parameter, provider As ProviderName) As List(Of DbParameter)
    If parameter Is Nothing Then
      Throw New ArgumentNullException(NameOf(parameter))
    End If
    If provider = 0 Then
      Throw New ArgumentException("Es wurde kein Provider angegeben.", NameOf(provider))
    End If

    Dim paramColl As New List(Of DbParameter)

    If parameter.ParameterType Is Nothing Then Return paramColl
    If parameter.ParameterType.ParType <> ParType.TableComboBox AndAlso parameter.ParameterType.ParType <> ParType.ChkTableComboBox Then Return paramColl
    If parameter.ParameterDetails.Count = 0 Then Return paramColl
    If parameter.ParameterDetail.ParamDetSelections.Count = 0 Then Return paramColl

    For Each sel In parameter.ParameterDetail.ParamDetSelections
      ' A selection whose SelReturnVal is not a key of the manager's variables adds no parameter.
      If parameter.Manager.Variables.ContainsKey(sel.SelReturnVal) Then
        Dim col = sel.Manager.RepDataDBInfo.GetColumn(parameter.ParameterDetail.DetTable, sel.SelFieldName)

        Dim p As DbParameter = provider.CreateDbParameter
        ' The column's data type from the detail table sets the DbType; when GetColumn returns
        ' Nothing, the provider type for "varchar" is used instead.
        If col IsNot Nothing Then
          p.DbType = DirectCast(parameter.Manager.RepDataDBInfo.GetProviderDbType(col.DataType), DbType)
        Else
          p.DbType = DirectCast(parameter.Manager.RepDataDBInfo.GetProviderDbType("varchar"), DbType)
        End If
        ' Only Sql (SqlClient, whose statement names them, see CreateWhereFromDetSel) gets named parameters, using the variable name such as
        ' "@ActualDate". The other providers get "?" placeholders, so values bind by their
        ' position in the list, which follows the order of ParamDetSelections.
        If provider = ProviderName.Sql Then
          p.ParameterName = sel.SelReturnVal
        Else
          p.ParameterName = "?"
        End If

        ' The value is the variable's current value in the manager, read when the list is built.
        p.Value = parameter.Manager.Variables(sel.SelReturnVal)
        paramColl.Add(p)
      End If
    Next sel

    Return paramColl
  End Function

  <Runtime.CompilerServices.Extension>
  Public Function CreateSqlString(parameter As Parameter, Optional wrapText As Boolean = False) As String
    If parameter Is Nothing Then
      Throw New ArgumentNullException(NameOf(parameter))
    End If

    If parameter.ParameterType Is Nothing Then Return ""

    Select Case parameter.ParameterType.ParType
      Case ParType.TableComboBox, ParType.ChkTableComboBox
        If parameter.ParameterDetail Is Nothing Then
          Return ""
        Else
          Return parameter.ParameterDetail.CreateSqlStmntForTableCbo(wrapText)
        End If
      Case Else
        Return ""
    End Select
  End Function

  Public Function TestSqlString(parameter As Parameter, ByRef errorText As String) As Boolean
    If parameter Is Nothing Then
      Throw New ArgumentNullException(NameOf(parameter))
    End If

    Dim sqlstr = CreateSqlString(parameter)
    ' A Nothing ParameterType also ends here, because CreateSqlString returns an empty string for
    ' it, so the Select below always sees a type.
    If String.IsNullOrWhiteSpace(sqlstr) Then Return True

    Dim provider As ProviderName
    Dim connStr As String = ""

    Select Case parameter.ParameterType.ParType

      Case ParType.ManualComboBox, ParType.ChkManualComboBox
        provider = parameter.Manager.ProviderName
        connStr = parameter.Manager.ConnectionString

      Case ParType.TableComboBox, ParType.ChkTableComboBox
        provider = parameter.Manager.RepDataProviderName
        connStr = parameter.Manager.RepDataConnectionString

    End Select

    Dim paramColl = GetParameters(parameter, provider)

    Return TestSqlString(parameter.DisplayName, provider, connStr, sqlstr, paramColl, errorText)
  End Function

  ''' <summary>
  ''' Runs the statement once with ExecuteScalar on a new connection and discards the result; any
  ''' exception gives False and an errorText of the formatted failure message with the parameter
  ''' name, a line break and the exception message.
  ''' </summary>
  Private Function TestSqlString(paramName As String, provider As ProviderName, connStr As String, sqlStr As String, parameters As IEnumerable(Of DbParameter), ByRef errorText As String) As Boolean
    Dim rc As Boolean = True
    errorText = ""
    Try
      Using conn As DbConnection = provider.CreateDbConnection(connStr)
        provider.ExecuteScalar(sqlStr, conn, Nothing, 30, parameters)
      End Using
    Catch ex As Exception
      errorText = String.Format(RptSrvApiStrings.ErrorSQLTestFailed, paramName) & vbCrLf
      errorText &= ex.Message
      rc = False
    End Try
    Return rc
  End Function

  ''' <summary>
  ''' Unknown ParCrType values fall back to DbType.Object. Number maps to Single here, while
  ''' TryParseToParamType parses Number as Double.
  ''' </summary>
  Public Function GetParamType(parameter As Parameter) As DbType
    If parameter Is Nothing Then
      Throw New ArgumentNullException(NameOf(parameter))
    End If

    Dim paramType As DbType = DbType.Object
    Select Case parameter.ParCrType
      Case ParCrType.Integer : paramType = DbType.Int32
      Case ParCrType.Number : paramType = DbType.Single
      Case ParCrType.Boolean : paramType = DbType.Boolean
      Case ParCrType.Date, ParCrType.DateTime, ParCrType.Time : paramType = DbType.DateTime
      Case ParCrType.String : paramType = DbType.String
      Case Else : paramType = DbType.Object
    End Select
    Return paramType
  End Function

  ''' <summary>
  ''' Parses the text form of value according to crParType, compared against ParCrType, then
  ''' converts it to T with CTypeDynamic. Nothing counts as an empty string, which fails every kind
  ''' except String. The numeric and date parses follow the current culture. A failed parse sets
  ''' convertedValue to Nothing, the default for a value type T.
  ''' </summary>
  Public Function TryParseToParamType(Of T)(crParType As Integer, value As Object, ByRef convertedValue As T) As Boolean
    Dim strValue As String = If(value IsNot Nothing, value.ToString, "")
    Select Case crParType
      Case ParCrType.Integer
        Dim intValue As Integer
        If Integer.TryParse(strValue, intValue) Then
          convertedValue = CTypeDynamic(Of T)(intValue)
          Return True
        Else
          convertedValue = Nothing
          Return False
        End If
      Case ParCrType.Number
        Dim doubleValue As Double
        If Double.TryParse(strValue, doubleValue) Then
          convertedValue = CTypeDynamic(Of T)(doubleValue)
          Return True
        Else
          convertedValue = Nothing
          Return False
        End If
      Case ParCrType.Boolean
        Dim boolValue As Boolean
        ' Numeric text decides first: "1" and "-1" give True, "0" gives False, any other number
        ' such as "2" fails; non-numeric text goes to Boolean.TryParse, so "true" or "False"
        ' succeed.
        If IsNumeric(strValue) Then
          If CDbl(strValue) = 1 OrElse CDbl(strValue) = -1 Then
            boolValue = True
          ElseIf CDbl(strValue) = 0 Then
            boolValue = False
          Else
            convertedValue = Nothing
            Return False
          End If
          convertedValue = CTypeDynamic(Of T)(boolValue)
          Return True
        ElseIf Boolean.TryParse(strValue, boolValue) Then
          convertedValue = CTypeDynamic(Of T)(boolValue)
          Return True
        Else
          convertedValue = Nothing
          Return False
        End If
      Case ParCrType.Date, ParCrType.Time, ParCrType.DateTime

        Dim dateValue As Date
        If Date.TryParse(strValue, dateValue) Then
          convertedValue = CTypeDynamic(Of T)(dateValue)
          Return True
        Else
          convertedValue = Nothing
          Return False
        End If
      Case ParCrType.String
        convertedValue = CTypeDynamic(Of T)(strValue)
        Return True
      Case Else
        convertedValue = Nothing
        Return False
    End Select
  End Function

  Public Function IsVariable(value As String) As Boolean
    If String.IsNullOrWhiteSpace(value) Then
      Return False
    ElseIf value.StartsWith("@") Then
      Return True
    End If
    Return False
  End Function

  ''' <summary>
  ''' Only text starting with "@" must be a key of variables; blank text and plain values always
  ''' pass.
  ''' </summary>
  Public Function IsValidVariable(variables As Variables, value As String) As Boolean
    If variables Is Nothing Then
      Throw New ArgumentNullException(NameOf(variables))
    End If

    If String.IsNullOrWhiteSpace(value) Then Return True
    If IsVariable(value) Then Return variables.ContainsKey(value)
    Return True
  End Function

End Module
