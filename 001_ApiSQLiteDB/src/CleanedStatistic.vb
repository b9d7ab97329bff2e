' Maps one row of tblmCleanedStatistics to a change-notifying object, using the same pattern as
' the other table classes here. Each SQLite-mapped property stores its value in a private field,
' compares the new value with the old through the shared Object.Equals, and raises PropertyChanged
' with its own name only after a real change. The row holds a Guid primary key, a Guid
' ObjectTypeKey, several text identifiers and three dates. The class validates nothing and fills
' no value itself, so every key and date must be set by the caller.
Imports System.ComponentModel

<SQLite.Table("tblmCleanedStatistics")>
Public Class CleanedStatistic
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Key is the primary key and starts as Guid.Empty. The class never generates one, so two
    ''' instances inserted without assigned keys would carry the same key value.
    ''' </summary>
    <SQLite.Column("Key"), SQLite.PrimaryKey()>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set(value As Guid)
            If Not Equals(_key, value) Then
                _key = value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    Private _key As Guid

    <SQLite.Column("ObjectIdMan")>
    Public Property ObjectIdMan As String
        Get
            Return _objectIdMan
        End Get
        Set(value As String)
            If Not Equals(_objectIdMan, value) Then
                _objectIdMan = value
                OnPropertyChanged("ObjectIdMan")
            End If
        End Set
    End Property
    Private _objectIdMan As String

    <SQLite.Column("ObjectTypeKey")>
    Public Property ObjectTypeKey As Guid
        Get
            Return _objectTypeKey
        End Get
        Set(value As Guid)
            If Not Equals(_objectTypeKey, value) Then
                _objectTypeKey = value
                OnPropertyChanged("ObjectTypeKey")
            End If
        End Set
    End Property
    Private _objectTypeKey As Guid

    <SQLite.Column("BarCodeCleanId")>
    Public Property BarCodeCleanId As String
        Get
            Return _barCodeCleanId
        End Get
        Set(value As String)
            ' BarCodeCleanId and RfidCleanId are separate strings with no check tying them
            ' together. Either can be Nothing, and Nothing versus an empty string counts as a
            ' change.
            If Not Equals(_barCodeCleanId, value) Then
                _barCodeCleanId = value
                OnPropertyChanged("BarCodeCleanId")
            End If
        End Set
    End Property
    Private _barCodeCleanId As String

    <SQLite.Column("RfidCleanId")>
    Public Property RfidCleanId As String
        Get
            Return _rfidCleanId
        End Get
        Set(value As String)
            If Not Equals(_rfidCleanId, value) Then
                _rfidCleanId = value
                OnPropertyChanged("RfidCleanId")
            End If
        End Set
    End Property
    Private _rfidCleanId As String

    <SQLite.Column("InitialDate")>
    Public Property InitialDate As Date
        Get
            Return _initialDate
        End Get
        Set(value As Date)
            ' InitialDate and SavedDate are independent, and nothing keeps them in order. Both
            ' default to Date.MinValue, and they are compared by ticks only, so a value differing
            ' just in Kind is ignored.
            If Not Equals(_initialDate, value) Then
                _initialDate = value
                OnPropertyChanged("InitialDate")
            End If
        End Set
    End Property
    Private _initialDate As Date

    <SQLite.Column("SavedDate")>
    Public Property SavedDate As Date
        Get
            Return _savedDate
        End Get
        Set(value As Date)
            If Not Equals(_savedDate, value) Then
                _savedDate = value
                OnPropertyChanged("SavedDate")
            End If
        End Set
    End Property
    Private _savedDate As Date

    <SQLite.Column("CompanyNr")>
    Public Property CompanyNr As Integer
        Get
            Return _companyNr
        End Get
        Set(value As Integer)
            If Not Equals(_companyNr, value) Then
                _companyNr = value
                OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property
    Private _companyNr As Integer

    <SQLite.Column("DateEdited")>
    Public Property DateEdited As Date
        Get
            Return _dateEdited
        End Get
        Set(value As Date)
            If Not Equals(_dateEdited, value) Then
                _dateEdited = value
                OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property
    Private _dateEdited As Date

    <SQLite.Column("UserEdited")>
    Public Property UserEdited As String
        Get
            Return _userEdited
        End Get
        Set(value As String)
            If Not Equals(_userEdited, value) Then
                _userEdited = value
                OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property
    Private _userEdited As String

    'property changed interface implementation
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' The event is raised after the field is updated, so a handler reading the property sees the
    ''' new value. With no handler attached nothing happens.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
