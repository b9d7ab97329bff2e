Imports System.ComponentModel

''' <summary>
''' The choices of the import/export window: the dump file, import or export, the whole
''' database or one company, new or existing company, and whether the dump is encrypted.
''' </summary>
Public Class Dataflow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Backing fields of the window's choices. Each setter below writes its field and then raises
    ''' PropertyChanged with its own property name, so controls bound to that property read the new
    ''' value.
    ''' </summary>
    Private _FilePath As String
    Private _Company As Base.Company
    Private _IsFullDatabase As Boolean
    Private _IsImport As Boolean
    Private _IsNewClient As Boolean
    Private _Crypted As Boolean

    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            ' The setters do not compare old and new values, so assigning the current value again
            ' still raises PropertyChanged.
            _FilePath = value
            OnPropertyChanged(NameOf(FilePath))
        End Set
    End Property

    Public Property Company As Base.Company
        Get
            Return _Company
        End Get
        Set(value As Base.Company)
            _Company = value
            OnPropertyChanged(NameOf(Company))
        End Set
    End Property

    Public Property IsFullDatabase As Boolean
        Get
            Return _IsFullDatabase
        End Get
        Set(value As Boolean)
            _IsFullDatabase = value
            OnPropertyChanged(NameOf(IsFullDatabase))
        End Set
    End Property

    Public Property IsImport As Boolean
        Get
            Return _IsImport
        End Get
        Set(value As Boolean)
            _IsImport = value
            OnPropertyChanged(NameOf(IsImport))
        End Set
    End Property

    Public Property IsNewClient As Boolean
        Get
            Return _IsNewClient
        End Get
        Set(value As Boolean)
            _IsNewClient = value
            OnPropertyChanged(NameOf(IsNewClient))
        End Set
    End Property

    Public Property Crypted As Boolean
        Get
            Return _Crypted
        End Get
        Set(value As Boolean)
            _Crypted = value
            OnPropertyChanged(NameOf(Crypted))
        End Set
    End Property

    ''' <summary>
    ''' Handlers receive this object as sender and the name of the one property that changed.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub OnPropertyChanged(propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so properties can be set before the
        ' window binds to this object.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
