Imports SQLite

''' <summary>
''' The connection to one SQLite file (sqlite-net). It is opened on construction and again on the
''' next use of Database after Disconnect; a missing file is created. Writes through
''' InsertOrReplace are gathered in one transaction until Commit.
''' </summary>
Public MustInherit Class BaseSQLiteDB
    Implements IDisposable

    Private ReadOnly _path As String
    Private _database As SQLiteConnection
    Private _isNewDB As Boolean
    Private _hasError As Boolean
    Private disposedValue As Boolean

    Public Sub New(path As String)
        If String.IsNullOrWhiteSpace(path) Then Throw New ArgumentNullException(NameOf(path))
        _path = path
        Connect()
    End Sub

    ''' <summary>
    ''' Nothing when the file cannot be opened; HasError is then set.
    ''' </summary>
    Protected ReadOnly Property Database As SQLiteConnection
        Get
            If _database Is Nothing AndAlso Not disposedValue Then Connect()
            Return _database
        End Get
    End Property

    ''' <summary>
    ''' True when the file did not exist before the connection was opened.
    ''' </summary>
    Public ReadOnly Property IsNewDB As Boolean
        Get
            Return _isNewDB
        End Get
    End Property

    Public ReadOnly Property HasError As Boolean
        Get
            Return _hasError
        End Get
    End Property

    Private Sub Connect()
        Try
            _isNewDB = Not IO.File.Exists(_path)
            _database = New SQLiteConnection(_path)
            _hasError = False
        Catch ex As Exception
            _database = Nothing
            _hasError = True
            Return
        End Try
        OnDBConnected()
    End Sub

    ''' <summary>
    ''' Runs each time the connection has been opened.
    ''' </summary>
    Protected Overridable Sub OnDBConnected()
    End Sub

    Public Function InsertOrReplace(obj As Object) As Integer
        If Not Database.IsInTransaction Then Database.BeginTransaction()
        Return Database.InsertOrReplace(obj)
    End Function

    Public Sub Commit()
        If _database IsNot Nothing AndAlso _database.IsInTransaction Then _database.Commit()
    End Sub

    Public Sub Disconnect()
        If _database IsNot Nothing Then
            _database.Dispose()
            _database = Nothing
        End If
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then Disconnect()
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
