' Maps a row of tblmObjectTypes to an object that notifies bindings. Each setter compares the new
' value with Object.Equals and raises PropertyChanged, named after the property, only when the
' value differs.
Imports System.ComponentModel
Imports SQLite

<Table("tblmObjectTypes")>
Public Class ObjectType
    Implements INotifyPropertyChanged

    Private _key As Guid
    <Column("Key")> <PrimaryKey>
    Public Property Key() As Guid
        Get
            Return _key
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(_key,value) Then
                _key = value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property

    Private _desType As String
    <Column("DesType")>
    Public Property DesType() As String
        Get
            Return _desType
        End Get
        Set(ByVal value As String)
            ' String comparison through Object.Equals is ordinal and case-sensitive, so a change
            ' of letter case alone counts as a change and raises the event; Nothing and any string
            ' also count as different.
            If Not Object.Equals(_desType,value) Then
                _desType = value
                OnPropertyChanged("DesType")
            End If
        End Set
    End Property

    Private _companyNr As Integer
    <Column("CompanyNr")>
    Public Property CompanyNr() As Integer
        Get
            Return _companyNr
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_companyNr,value) Then
                _companyNr = value
                OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property

    Private _dateEdited As DateTime
    <Column("DateEdited")>
    Public Property DateEdited() As DateTime
        Get
            Return _dateEdited
        End Get
        Set(ByVal value As DateTime)
            ' DateTime equality compares ticks only. A value that differs only in Kind, local
            ' versus UTC, is treated as unchanged, and the field keeps its old Kind.
            If Not Object.Equals(_dateEdited,value) Then
                _dateEdited = value
                OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property

    Private _userEdited As String
    <Column("UserEdited")>
    Public Property UserEdited() As String
        Get
            Return _userEdited
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_userEdited,value) Then
                _userEdited = value
                OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property

#Region "Implement INotifyPropertyChanged interface"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised after the field is set; with no subscribers RaiseEvent has no effect.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me,New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region


End Class
