' Maps one row of tblmDigitalTypes to an object: a Guid primary key, a description, CompanyNr and
' an edit stamp. Each setter raises PropertyChanged whenever it receives a value different from
' the stored one, following the same compare, write, notify order as the other table classes.
Imports System.ComponentModel

<SQLite.Table("tblmDigitalTypes")>
Public Class DigitalType
    Implements INotifyPropertyChanged

    <SQLite.Column("Key"), SQLite.PrimaryKey()>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set(value As Guid)
            ' A new instance holds Guid.Empty and the class never generates a key. A key must be
            ' assigned before this row can be told apart from other rows without keys.
            If Not Equals(_key, value) Then
                _key = value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    Private _key As Guid

    <SQLite.Column("Desc")>
    Public Property Desc As String
        Get
            Return _desc
        End Get
        Set(value As String)
            ' Desc is compared ordinally, so a change in letter case alone raises an event.
            If Not Equals(_desc, value) Then
                _desc = value
                OnPropertyChanged("Desc")
            End If
        End Set
    End Property
    Private _desc As String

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
    ''' With no subscriber attached, RaiseEvent does nothing.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
