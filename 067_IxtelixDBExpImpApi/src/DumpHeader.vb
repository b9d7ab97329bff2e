''' <summary>
''' Holds a dump's header ("O") line, whose 14 values run: option code, company number, business
''' year, company name, option info, schema version, application version, product id, product name,
''' export date, database name, server, database application name and version. ToTextLine writes
''' them in that order, escaped and each followed by "|". InitHeader needs exactly 14 values,
''' collects every parse failure by 1-based field number, and throws one ArgumentException after all
''' fields are set. Blank input gives -1 for the option code, 0 for other integers, null for company
''' and year, and Date.MinValue for the date.
''' </summary>
Public NotInheritable Class DumpHeader


    Friend Sub New()
        _RowType = DumpFormat.HeaderLineType
        Me.ExportDate = Date.Now
    End Sub

    Friend Sub New(data As List(Of String))
        Me.New()
        InitHeader(data)
    End Sub


    Private _RowType As Char
    Public ReadOnly Property RowType As Char
        Get
            Return _RowType
        End Get
    End Property

    Private _OptionCode As Integer
    ''' <summary>
    ''' Code des Dump-Types.
    ''' </summary>
    Public Property OptionCode() As Integer
        Get
            Return _OptionCode
        End Get
        Set(value As Integer)
            _OptionCode = value
        End Set
    End Property

    Private companyNumberValue As Nullable(Of Integer)

    Friend Property CompanyNr As Integer
        Get
            Return companyNumberValue.GetValueOrDefault()
        End Get
        Set(value As Integer)

            companyNumberValue = If(value = 0, New Integer?, value)
        End Set
    End Property

    Public Property CompanyNumber() As Nullable(Of Integer)
        Get
            Return companyNumberValue
        End Get
        Set(value As Nullable(Of Integer))
            companyNumberValue = value
        End Set
    End Property

    Private businessYearNumberValue As Nullable(Of Integer)

    Friend Property BusinessYearNr As Integer
        Get
            Return businessYearNumberValue.GetValueOrDefault()
        End Get
        Set(value As Integer)

            businessYearNumberValue = If(value = 0, New Integer?, value)
        End Set
    End Property

    Public Property BusinessYearNumber() As Nullable(Of Integer)
        Get
            Return businessYearNumberValue
        End Get
        Set(value As Nullable(Of Integer))
            businessYearNumberValue = value
        End Set
    End Property
    Private _CompanyName As String
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(value As String)
            _CompanyName = value
        End Set
    End Property
    Private _OptionCodeInfo As String
    Public Property OptionCodeInfo() As String
        Get
            Return _OptionCodeInfo
        End Get
        Set(value As String)
            _OptionCodeInfo = value
        End Set
    End Property

    Private _DbShemaVersion As Integer
    Friend Property DbShemaVersion() As Integer
        Get
            Return _DbShemaVersion
        End Get
        Set(value As Integer)
            _DbShemaVersion = value
        End Set
    End Property

    Private _DbShemaVersionText As String
    Friend Property DbShemaVersionText() As String
        Get
            Return _DbShemaVersionText
        End Get
        Set(value As String)
            _DbShemaVersionText = value
        End Set
    End Property


    Private _AppVersion As String
    Friend Property AppVersion() As String
        Get
            Return _AppVersion
        End Get
        Set(value As String)
            _AppVersion = value
        End Set
    End Property


    Private _Flavour As Integer
    Friend Property Flavour() As Integer
        Get
            Return _Flavour
        End Get
        Set(value As Integer)
            _Flavour = value
        End Set
    End Property

    Private _FlavourName As String
    Friend Property FlavourName() As String
        Get
            Return _FlavourName
        End Get
        Set(value As String)
            _FlavourName = value
        End Set
    End Property


    Private _DBName As String
    Friend Property DBName() As String
        Get
            Return _DBName
        End Get
        Set(value As String)
            _DBName = value
        End Set
    End Property
    Private _SqlServer As String
    Friend Property SqlServer() As String
        Get
            Return _SqlServer
        End Get
        Set(value As String)
            _SqlServer = value
        End Set
    End Property
    Private _DBAppName As String
    Friend Property DBAppName() As String
        Get
            Return _DBAppName
        End Get
        Set(value As String)
            _DBAppName = value
        End Set
    End Property
    Private _DBAppVersion As String
    Friend Property DBAppVersion() As String
        Get
            Return _DBAppVersion
        End Get
        Set(value As String)
            _DBAppVersion = value
        End Set
    End Property

    Public Property DatabaseSchemaVersion() As String
        Get
            If Not String.IsNullOrWhiteSpace(Me.DbShemaVersionText) Then
                Return Me.DbShemaVersionText
            End If
            Return Me.DbShemaVersion.ToString()
        End Get
        Set(value As String)
            Me.DbShemaVersionText = value
            Dim iValue As Integer
            If Integer.TryParse(value, iValue) Then
                Me.DbShemaVersion = iValue
            End If
        End Set
    End Property

    Public Property ApplicationVersion() As String
        Get
            Return Me.AppVersion
        End Get
        Set(value As String)
            Me.AppVersion = value
        End Set
    End Property

    Public Property ProductId() As Integer
        Get
            Return Me.Flavour
        End Get
        Set(value As Integer)
            Me.Flavour = value
        End Set
    End Property

    Public Property ProductName() As String
        Get
            Return Me.FlavourName
        End Get
        Set(value As String)
            Me.FlavourName = value
        End Set
    End Property

    Public Property DatabaseName() As String
        Get
            Return Me.DBName
        End Get
        Set(value As String)
            Me.DBName = value
        End Set
    End Property

    Public Property ServerName() As String
        Get
            Return Me.SqlServer
        End Get
        Set(value As String)
            Me.SqlServer = value
        End Set
    End Property

    Public Property DatabaseApplicationName() As String
        Get
            Return Me.DBAppName
        End Get
        Set(value As String)
            Me.DBAppName = value
        End Set
    End Property

    Public Property DatabaseApplicationVersion() As String
        Get
            Return Me.DBAppVersion
        End Get
        Set(value As String)
            Me.DBAppVersion = value
        End Set
    End Property

    Public ReadOnly Property DBAppServerInfo() As String
        Get
            Return Me.DatabaseApplicationName + " (" + Me.DatabaseApplicationVersion + ")"
        End Get
    End Property

    Private exportDateValue As Date
    Public Property ExportDate As Date
        Get
            Return Me.exportDateValue
        End Get
        Friend Set(value As Date)
            Me.exportDateValue = value
        End Set
    End Property

    Private textEncodingValue As Text.Encoding = Text.Encoding.UTF8
    Friend Property TextEncoding As Text.Encoding
        Get
            Return textEncodingValue
        End Get
        Set(value As Text.Encoding)
            textEncodingValue = If(value, Text.Encoding.UTF8)
        End Set
    End Property

    Friend Sub InitHeader(data As List(Of String))
        If data Is Nothing Then
            Throw New ArgumentNullException("data")
        End If

        If data.Count <> 14 Then
            Throw New ArgumentException(GlobalStrings.ErrInvalidArraySize, "data")
        End If

        Dim errors As New List(Of String)()

        Me.OptionCode = ParseInteger(data(0), 1, -1, errors)
        Me.CompanyNumber = ParseNullableInteger(data(1), 2, errors)
        Me.BusinessYearNumber = ParseNullableInteger(data(2), 3, errors)
        Me.CompanyName = data(3)
        Me.OptionCodeInfo = data(4)

        Me.DbShemaVersionText = data(5)
        Me.DbShemaVersion = ParseInteger(data(5), 6, 0, errors)
        Me.AppVersion = data(6)
        Me.Flavour = ParseInteger(data(7), 8, 0, errors)
        Me.FlavourName = data(8)
        Me.ExportDate = ParseExportDate(data(9), errors)
        Me.DBName = data(10)
        Me.SqlServer = data(11)
        Me.DBAppName = data(12)
        Me.DBAppVersion = data(13)

        If errors.Count > 0 Then
            Throw New ArgumentException(String.Join(vbCrLf, errors), "data")
        End If

    End Sub

    Friend Function ToTextLine() As String

        Dim row As New List(Of String)()
        row.Add(Me.OptionCode.ToString())
        row.Add(If(Me.CompanyNumber.HasValue, Me.CompanyNumber.Value.ToString(), String.Empty))
        row.Add(If(Me.BusinessYearNumber.HasValue, Me.BusinessYearNumber.Value.ToString(), String.Empty))
        row.Add(Me.CompanyName)
        row.Add(Me.OptionCodeInfo)

        row.Add(If(Not String.IsNullOrWhiteSpace(Me.DbShemaVersionText), Me.DbShemaVersionText, Me.DbShemaVersion.ToString()))
        row.Add(Me.AppVersion)
        row.Add(Me.Flavour.ToString())
        row.Add(If(Me.FlavourName, String.Empty))
        row.Add(Me.ExportDate.ToString("G"))
        row.Add(Me.DBName)
        row.Add(Me.SqlServer)
        row.Add(Me.DBAppName)
        row.Add(Me.DBAppVersion)

        Dim escaped As IEnumerable(Of String) = row

        Dim sb As New System.Text.StringBuilder()
        sb.Append(Me.RowType)
        sb.Append(DumpFormat.Separator)

        For Each value As String In DumpEscaping.EscapeValues(escaped)
            sb.Append(value)
            sb.Append(DumpFormat.Separator)
        Next

        Return sb.ToString()
    End Function

    Private Shared Function ParseInteger(value As String, fieldNumber As Integer, defaultValue As Integer, errors As List(Of String)) As Integer

        If String.IsNullOrWhiteSpace(value) Then
            Return defaultValue
        End If

        Dim parsed As Integer
        If Integer.TryParse(value, parsed) Then
            Return parsed
        End If

        errors.Add(String.Format(GlobalStrings.ErrConvertFieldToInteger, fieldNumber))
        Return defaultValue
    End Function

    Private Shared Function ParseNullableInteger(value As String, fieldNumber As Integer, errors As List(Of String)) As Integer?

        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim parsed As Integer
        If Integer.TryParse(value, parsed) Then
            Return parsed
        End If

        errors.Add(String.Format(GlobalStrings.ErrConvertFieldToInteger, fieldNumber))
        Return Nothing
    End Function

    Private Shared Function ParseExportDate(value As String, errors As List(Of String)) As Date

        If String.IsNullOrWhiteSpace(value) Then
            Return Date.MinValue
        End If

        Dim parsed As Date
        If Date.TryParse(value, parsed) Then
            Return parsed
        End If

        errors.Add(String.Format(GlobalStrings.ErrConvertFieldToDate, 10))
        Return Date.MinValue
    End Function
End Class
