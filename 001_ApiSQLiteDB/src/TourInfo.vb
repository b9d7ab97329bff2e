' Maps one row of the SQLite table tblmTourInfo to an object keyed by a Guid. It holds a tour's
' Status code, its Started and Finished times, and creator, company and edit columns. Each setter
' updates its backing field and raises PropertyChanged with its own property name only when
' Object.Equals reports a different value. It loads no related records and keeps no cache, so
' changing a column leads to nothing beyond that single notification.
Imports System.ComponentModel
Imports SQLite

<Table("tblmTourInfo")>
Public Class TourInfo
    Implements INotifyPropertyChanged

    Private _key As Guid
    <Column("Key"), PrimaryKey>
    Public Property Key As Guid
        Get
            Return Me._key
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._key, value) Then
                Me._key = value
                Me.OnPropertyChanged("Key")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Status is a bare Integer; this class neither limits its range nor ties it to Started or
    ''' Finished, so any combination can be stored.
    ''' </summary>
    Private _status As Integer
    <Column("Status")>
    Public Property Status As Integer
        Get
            Return Me._status
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._status, value) Then
                Me._status = value
                Me.OnPropertyChanged("Status")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Started and Finished are independent Date columns; no setter compares them, so Finished may
    ''' be set earlier than Started or left at its default.
    ''' </summary>
    Private _started As Date
    <Column("Started")>
    Public Property Started As Date
        Get
            Return Me._started
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._started, value) Then
                Me._started = value
                Me.OnPropertyChanged("Started")
            End If
        End Set
    End Property

    Private _finished As Date
    <Column("Finished")>
    Public Property Finished As Date
        Get
            Return Me._finished
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._finished, value) Then
                Me._finished = value
                Me.OnPropertyChanged("Finished")
            End If
        End Set
    End Property

    Private _creator As String
    <Column("Creator")>
    Public Property Creator As String
        Get
            Return Me._creator
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._creator, value) Then
                Me._creator = value
                Me.OnPropertyChanged("Creator")
            End If
        End Set
    End Property

    Private _companyNr As Integer
    <Column("CompanyNr")>
    Public Property CompanyNr As Integer
        Get
            Return Me._companyNr
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._companyNr, value) Then
                Me._companyNr = value
                Me.OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateEdited and UserEdited are ordinary columns; no setter here updates them when other
    ''' properties change, so the code that saves a row must set them itself.
    ''' </summary>
    Private _dateEdited As Date
    <Column("DateEdited")>
    Public Property DateEdited As Date
        Get
            Return Me._dateEdited
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._dateEdited, value) Then
                Me._dateEdited = value
                Me.OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property

    Private _userEdited As String
    <Column("UserEdited")>
    Public Property UserEdited As String
        Get
            Return Me._userEdited
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._userEdited, value) Then
                Me._userEdited = value
                Me.OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property
    ' Public event.
    Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Builds a new PropertyChangedEventArgs for each call; the name passed must match a property
    ''' name exactly for bound views to refresh that property.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
