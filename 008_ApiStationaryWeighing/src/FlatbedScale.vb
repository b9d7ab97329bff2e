' Holds one flatbed-scale weighing record read from a SQL Server table and exposes it as
' change-notifying properties. Callers build a connection with GetSqlConnection and a query with
' GetSelectQuery or GetDeleteQuery, both keyed on the GL0A column. They then pass both to
' GetFlatbedScaleData or DeleteEntry. GetFlatbedScaleData copies the first returned row into a new
' instance and turns its text columns into dates, times and weights through the private Parse
' helpers. Most setters raise PropertyChanged only when the stored value really changes.
Imports System.ComponentModel
Imports System.Text
Imports Ixtelix.DataAdapter
Imports Ixtelix.Data
Imports System.Data.SqlClient
Imports System.Data

Public Class FlatbedScale
    Implements INotifyPropertyChanged

    Private _insertTimedate As Nullable(Of DateTime)
    Public Property InsertTimedate() As Nullable(Of DateTime)
        Get
            Return _insertTimedate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            ' Object.Equals is used because <> on two Nullable values yields Nothing when either
            ' side is empty, and If treats that as False, so a change to or from Nothing would go
            ' unnoticed.
            If Not Object.Equals(_insertTimedate, value) Then
                _insertTimedate = value
                OnPropertyChanged("InsertTimedate")
            End If
        End Set
    End Property

    Private _libraNbr As String
    ''' <summary>
    ''' Unlike the other properties, this setter stores every value and never raises
    ''' PropertyChanged, so bound views are not told when it changes.
    ''' </summary>
    Public Property LibraNbr() As String
        Get
            Return _libraNbr
        End Get
        Set(ByVal value As String)
            _libraNbr = value
        End Set
    End Property

    Private _weighingDate As Nullable(Of DateTime)
    Public Property WeighingDate() As Nullable(Of DateTime)
        Get
            Return _weighingDate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            If Not Object.Equals(_weighingDate, value) Then
                _weighingDate = value
                OnPropertyChanged("WeighingDate")
            End If
        End Set
    End Property

    Private _weighingTime As Nullable(Of DateTime)
    Public Property WeighingTime() As Nullable(Of DateTime)
        Get
            Return _weighingTime
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            If Not Object.Equals(_weighingTime, value) Then
                _weighingTime = value
                OnPropertyChanged("WeighingTime")
            End If
        End Set
    End Property

    Private _runningNbr As Integer
    Public Property RunningNbr() As Integer
        Get
            Return _runningNbr
        End Get
        Set(ByVal value As Integer)
            If _runningNbr <> value Then
                _runningNbr = value
                OnPropertyChanged("RunningNbr")
            End If
        End Set
    End Property

    Private _partNbr As String
    Public Property PartNbr() As String
        Get
            Return _partNbr
        End Get
        Set(ByVal value As String)
            ' VB's <> on strings treats Nothing and an empty string as equal, so switching between
            ' those two values raises no event and keeps the old one.
            If _partNbr <> value Then
                _partNbr = value
                OnPropertyChanged("PartNbr")
            End If
        End Set
    End Property

    Private _partDesc As String
    Public Property PartDesc() As String
        Get
            Return _partDesc
        End Get
        Set(ByVal value As String)
            If _partDesc <> value Then
                _partDesc = value
                OnPropertyChanged("PartDesc")
            End If
        End Set
    End Property

    Private _brutto As Single
    Public Property Brutto() As Single
        Get
            Return _brutto
        End Get
        Set(ByVal value As Single)
            If _brutto <> value Then
                _brutto = value
                OnPropertyChanged("Brutto")
            End If
        End Set
    End Property

    Private _tara As Single
    Public Property Tara() As Single
        Get
            Return _tara
        End Get
        Set(ByVal value As Single)
            If _tara <> value Then
                _tara = value
                OnPropertyChanged("Tara")
            End If
        End Set
    End Property

    Private _netto As Single
    Public Property Netto() As Single
        Get
            Return _netto
        End Get
        Set(ByVal value As Single)
            If _netto <> value Then
                _netto = value
                OnPropertyChanged("Netto")
            End If
        End Set
    End Property

    Private _licenceplate As String
    Public Property Licenceplate() As String
        Get
            Return _licenceplate
        End Get
        Set(ByVal value As String)
            If _licenceplate <> value Then
                _licenceplate = value
                OnPropertyChanged("Licenceplate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set to True only by GetFlatbedScaleData when the query matched no rows; all other fields are
    ''' then left at their defaults.
    ''' </summary>
    Private _isEmpty As Boolean
    Public Property IsEmpty() As Boolean
        Get
            Return _isEmpty
        End Get
        Set(ByVal value As Boolean)
            If _isEmpty <> value Then
                _isEmpty = value
                OnPropertyChanged("IsEmpty")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Produces SELECT * FROM tblName WHERE GL0A = runningNbr. The number is appended as given and
    ''' without quotes, so it must already be valid SQL text for that column.
    ''' </summary>
    Public Shared Function GetSelectQuery(tblName As String, runningNbr As String) As String
        Dim sb As New StringBuilder
        sb.Append("SELECT * FROM ")
        sb.Append(tblName)
        sb.Append(" WHERE ")
        sb.Append("GL0A")
        sb.Append(" = ")
        sb.Append(runningNbr)
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Uses the same WHERE clause as GetSelectQuery, so a row read through one query can be removed
    ''' with the other.
    ''' </summary>
    Public Shared Function GetDeleteQuery(tblName As String, runningNbr As String) As String
        Dim sb As New StringBuilder
        sb.Append("DELETE FROM ")
        sb.Append(tblName)
        sb.Append(" WHERE ")
        sb.Append("GL0A")
        sb.Append(" = ")
        sb.Append(runningNbr)
        Return sb.ToString
    End Function
    Public Shared Function GetSqlConnection(weigDev As WeighingDevice) As SqlConnection
        Return GetSqlConnection(
            weigDev.SQLServerName,
            weigDev.SQLDbName,
            weigDev.SQLTrustedConn,
            weigDev.SQLLogin,
            weigDev.SQLPassword)
    End Function
    Public Shared Function GetSqlConnection(server As String,
                                            catalog As String,
                                            integratedSecurity As Boolean,
                                            login As String,
                                            password As String) As SqlConnection
        Dim ssb As New SqlConnectionStringBuilder
        ssb.DataSource = server
        ssb.InitialCatalog = catalog
        ssb.IntegratedSecurity = integratedSecurity
        ' Login and password are set only for SQL authentication; with integrated security they
        ' are not used. The connection is returned unopened.
        If Not integratedSecurity Then
            ssb.UserID = login
            ssb.Password = password
        End If
        Return New SqlConnection(ssb.ToString)
    End Function
    Public Shared Sub DeleteEntry(sqlConnection As SqlConnection,
                                  query As String)
        ' A missing connection or a blank query makes the call do nothing, and no row count is
        ' reported back to the caller.
        If sqlConnection Is Nothing Then Return
        If String.IsNullOrWhiteSpace(query) Then Return
        SqlAdapter.ExecuteNonQuery(
                query,
                sqlConnection,
                Nothing,
                30,
                Nothing)
    End Sub
    Public Shared Function GetFlatbedScaleData(tblName As String,
                                               query As String,
                                               sqlConnection As SqlConnection) As FlatbedScale
        ' Returns Nothing for missing inputs or for any exception while loading or converting. An
        ' instance with IsEmpty True means the query matched no rows, so callers must tell these
        ' two cases apart.
        If sqlConnection Is Nothing Then Return Nothing
        If String.IsNullOrWhiteSpace(tblName) Then Return Nothing
        If String.IsNullOrWhiteSpace(query) Then Return Nothing

        Dim fltbScale As New FlatbedScale

        Try
            Dim dts As _
                System.Data.DataSet = SqlAdapter.LoadFromTable(Nothing,
                                                               tblName,
                                                               query,
                                                               sqlConnection,
                                                               Nothing,
                                                               MissingSchemaAction.Add,
                                                               True)
            ' Only the first table's row count is checked here, while every field below is read
            ' from the table looked up by tblName.
            If dts.Tables(0).Rows.Count = 0 Then
                fltbScale.IsEmpty = True
                Return fltbScale
            End If

            ' Each FirstOrDefault takes the value from the first row, and any further rows are
            ' ignored.
            fltbScale.InsertTimedate =
                (From itm In dts.Tables(tblName)
                 Select itm.Field(Of Nullable(Of DateTime))("INSERT_TIMEDATA")).FirstOrDefault

            ' CInt throws on a non-numeric GL0A. That exception lands in the Catch and discards
            ' the whole record, not just this field.
            fltbScale.RunningNbr =
                CInt((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GL0A")).FirstOrDefault)

            fltbScale.WeighingDate =
                ParseWeighingDate((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GL0E")).FirstOrDefault)

            fltbScale.PartNbr =
                (From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("BW92_2")).FirstOrDefault

            fltbScale.PartDesc =
                (From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("BW92_3")).FirstOrDefault

            ' GD07, GD02 and GD01 feed Brutto, Tara and Netto as semicolon-separated text that
            ' ParseWeight decodes.
            fltbScale.Brutto =
                ParseWeight((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GD07")).FirstOrDefault)

            fltbScale.Tara =
                ParseWeight((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GD02")).FirstOrDefault)

            fltbScale.Netto =
                ParseWeight((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GD01")).FirstOrDefault)

            fltbScale.LibraNbr =
                (From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("DEVICE")).FirstOrDefault

            fltbScale.WeighingTime =
                ParseWeighingTime((From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("GL0C")).FirstOrDefault)

            fltbScale.Licenceplate =
                (From itm In dts.Tables(tblName)
                 Select itm.Field(Of String)("BW92_1")).FirstOrDefault

        Catch ex As Exception
            Return Nothing
        End Try
        Return fltbScale
    End Function

    ''' <summary>
    ''' Reads an eight-character string as day (characters 0–1), month (2–3) and year (4–7). Blank
    ''' or wrong-length input gives DateTime.MinValue rather than Nothing. Out-of-range parts make
    ''' New DateTime throw, which fails the whole load.
    ''' </summary>
    Private Shared Function ParseWeighingDate(data As String) As DateTime
        If String.IsNullOrWhiteSpace(data) Then Return DateTime.MinValue
        If data.Length <> 8 Then Return DateTime.MinValue
        'data 08122008
        Return New DateTime(CInt(data.Substring(4, 4)),
                             CInt(data.Substring(2, 2)),
                             CInt(data.Substring(0, 2)))
    End Function
    ''' <summary>
    ''' Reads HHMMSS into a DateTime on the DateTime.MinValue date, so only the time of day carries
    ''' meaning; for example, 151144 becomes 15:11:44. Blank or wrong-length input gives
    ''' DateTime.MinValue.
    ''' </summary>
    Private Shared Function ParseWeighingTime(data As String) As DateTime
        If String.IsNullOrWhiteSpace(data) Then Return DateTime.MinValue
        If data.Length <> 6 Then Return DateTime.MinValue
        'data 151144
        Return New DateTime(1, 1, 1,
                            CInt(data.Substring(0, 2)),
                            CInt(data.Substring(2, 2)),
                            CInt(data.Substring(4, 2)))

    End Function
    ''' <summary>
    ''' Takes the third semicolon field as a count of tenths. In the sample, 15600 is split into
    ''' 1560 and 0 and parsed as 1560.0 with the invariant culture, so the dot is always read as the
    ''' decimal point. Fewer than three fields, or a non-numeric third field, throws.
    ''' </summary>
    Private Shared Function ParseWeight(data As String) As Single
        'sample 'kg;lb;15600;kB'
        If String.IsNullOrWhiteSpace(data) Then Return 0
        Dim rawWeigth As Integer
        Dim parts As String()
        parts = data.Split(";"c)
        rawWeigth = CInt(parts(2))
        ' Zero returns before the string split. A one-digit value still goes through it, so 5
        ' becomes ".5", which parses as 0.5.
        If rawWeigth = 0 Then Return 0
        Return Single.Parse(parts(2).Substring(0, parts(2).Length - 1) & "." & parts(2).Substring(parts(2).Length - 1, 1), System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Overridable, so a derived class can add its own handling around raising PropertyChanged.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Event PropertyChanged(
        ByVal sender As System.Object,
        ByVal e As System.ComponentModel.PropertyChangedEventArgs) _
        Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

End Class
