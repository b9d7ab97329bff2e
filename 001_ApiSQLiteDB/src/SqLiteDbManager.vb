' Keeps one process-wide manager, handed out by CreateInstance under a lock, that owns a single
' SQLiteDb opened from a file path. Setting SqLiteDbPath disposes any current database and, for a
' non-blank path, opens a new one, while the SQLiteDB getter also opens it lazily on first access.
' A database is opened only when the path is non-blank and either the file exists or
' CreateDbWhenNotExists is true, so CreateDbWhenNotExists must be set before the path to take
' effect on that assignment. PropertyChanged events let bound views refresh SQLiteDB and
' ScanedObjItems after a reopen.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class SqLiteDbManager
    Implements IDisposable, INotifyPropertyChanged

    Private Shared _instance As SqLiteDbManager
    Private Shared ReadOnly syncObj As New Object
    Private _SqLiteDbPath As String
    Private _SQLiteDB As SQLiteDb
    Private disposedValue As Boolean
    Private _CreateDbWhenNotExists As Boolean

    Private Sub New()
    End Sub

    Public Property SqLiteDbPath As String
        Get
            Return _SqLiteDbPath
        End Get

        Set(value As String)
            ' Nothing compared with Nothing, or an equal string, counts as no change, so
            ' reassigning the same path keeps the open database.
            If String.Equals(_SqLiteDbPath, value) = False Then
                _SqLiteDbPath = value
                OnPropertyChanged()

                ' Both branches drop the old database first; only a non-blank path reopens, so a
                ' blank one leaves SQLiteDB as Nothing.
                If String.IsNullOrWhiteSpace(_SqLiteDbPath) Then
                    DestroySqLiteDB()
                Else
                    DestroySqLiteDB()
                    CreateSqLiteDB()
                End If
            End If
        End Set
    End Property

    Public Property CreateDbWhenNotExists As Boolean
        Get
            Return _CreateDbWhenNotExists
        End Get

        Set(value As Boolean)
            _CreateDbWhenNotExists = value
        End Set
    End Property


    Public ReadOnly Property SQLiteDB As SQLiteDb
        Get
            ' Can still return Nothing when the path is blank, or when the file is missing and
            ' CreateDbWhenNotExists is false.
            If _SQLiteDB Is Nothing Then
                CreateSqLiteDB()
            End If

            Return _SQLiteDB
        End Get
    End Property

    Public ReadOnly Property ScanedObjItems As ObjectModel.ObservableCollection(Of ScanedObjectItem)
        Get
            ' Null-conditional access yields Nothing instead of throwing when no database could be
            ' opened.
            Return Me.SQLiteDB?.ScanedObjectItems
        End Get
    End Property


    Public Shared Function CreateInstance() As SqLiteDbManager
        SyncLock (syncObj)
            If _instance Is Nothing Then
                _instance = New SqLiteDbManager()
            End If

            Return _instance
        End SyncLock
    End Function

    ''' <summary>
    ''' Clearing the field after disposal means the next CreateInstance builds a fresh manager with
    ''' no path set.
    ''' </summary>
    Public Shared Sub DestroyInstance()
        SyncLock (syncObj)
            If _instance IsNot Nothing Then
                _instance.Dispose()
                _instance = Nothing
            End If
        End SyncLock
    End Sub

    Private Sub CreateSqLiteDB()
        If _SQLiteDB Is Nothing AndAlso Not String.IsNullOrWhiteSpace(SqLiteDbPath) AndAlso (CreateDbWhenNotExists OrElse IO.File.Exists(SqLiteDbPath)) Then
            _SQLiteDB = New SQLiteDb(_SqLiteDbPath)
            OnPropertyChanged(NameOf(SQLiteDB))
            OnPropertyChanged(NameOf(ScanedObjItems))
        End If
    End Sub

    Private Sub DestroySqLiteDB()
        If _SQLiteDB IsNot Nothing Then
            _SQLiteDB.Dispose()
            _SQLiteDB = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Only the first call releases the database; disposedValue makes later calls do nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                DestroySqLiteDB()
            End If

            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method 
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        ' A blank property name is ignored instead of being raised.
        If Not String.IsNullOrWhiteSpace(propertyName) Then RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
