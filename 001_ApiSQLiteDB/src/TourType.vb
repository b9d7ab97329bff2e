' Represents one row of the tblmTourTypes table, mapped by sqlite-net attributes with Key as
' primary key. Each property keeps a private field and raises PropertyChanged only when an
' assignment changes its value. Unlike Tour and ToursAdr, it holds no database manager and loads
' nothing, and its implicit parameterless constructor lets sqlite-net create instances.
Imports SQLite
Imports System.ComponentModel

<TableAttribute("tblmTourTypes")>
Public Class TourType
    Implements INotifyPropertyChanged
    Private _key As Guid
    <SQLite.ColumnAttribute("Key")>
    <PrimaryKey>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set
            ' Object.Equals on the boxed values skips the event when the same value is assigned
            ' again; every setter below works the same way.
            If Not Object.Equals(_key, Value) Then
                _key = Value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    Private _name As String
    <SQLite.ColumnAttribute("Name")>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set
            If Not Object.Equals(_name, Value) Then
                _name = Value
                OnPropertyChanged("Name")
            End If
        End Set
    End Property
    Private _tourType As String
    <SQLite.ColumnAttribute("TourType")>
    Public Property TourType As String
        Get
            Return _tourType
        End Get
        Set
            If Not Object.Equals(_tourType, Value) Then
                _tourType = Value
                OnPropertyChanged("TourType")
            End If
        End Set
    End Property
    Private _companyNr As Integer
    <SQLite.ColumnAttribute("CompanyNr")>
    Public Property CompanyNr As Integer
        Get
            Return _companyNr
        End Get
        Set
            If Not Object.Equals(_companyNr, Value) Then
                _companyNr = Value
                OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property
    Private _dateEdited As Date
    <SQLite.ColumnAttribute("DateEdited")>
    Public Property DateEdited As Date
        Get
            Return _dateEdited
        End Get
        Set
            If Not Object.Equals(_dateEdited, Value) Then
                _dateEdited = Value
                OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property
    Private _userEdited As String
    <SQLite.ColumnAttribute("UserEdited")>
    Public Property UserEdited As String
        Get
            Return _userEdited
        End Get
        Set
            If Not Object.Equals(_userEdited, Value) Then
                _userEdited = Value
                OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Listeners receive the name each setter passes as a literal, so a renamed property needs its
    ''' string updated to keep bindings working.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
