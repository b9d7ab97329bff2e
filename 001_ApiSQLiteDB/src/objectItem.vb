' Maps one row of the SQLite table tblmObjectItems to a bindable object through the sqlite-net
' Table, Column and PrimaryKey attributes. Each property keeps its value in a private field. A
' setter raises PropertyChanged with the property's name only when Object.Equals reports a
' different value, so bindings refresh once per real change and repeated equal assignments stay
' silent.
Imports System.ComponentModel
Imports SQLite

<Table("tblmObjectItems")>
Public Class ObjectItem
    Implements INotifyPropertyChanged

    Private _key As Guid
    ''' <summary>
    ''' Key is the primary key, so sqlite-net locates the row by it on update and delete; two
    ''' objects with the same Key address the same row.
    ''' </summary>
    <Column("Key")> <PrimaryKey>
    Public Property Key() As Guid
        Get
            Return _key
        End Get
        Set(ByVal value As Guid)
            ' Both Guids are boxed and compared by value, so assigning an equal Guid raises no
            ' event.
            If Not Object.Equals(_key,value) Then
                _key = value
                ' This string must match the property name exactly; renaming the property without
                ' changing it leaves bindings unaware of changes.
                OnPropertyChanged("Key")
            End If
        End Set
    End Property

    Private _objectIDMan As String
    <Column("ObjectIDMan")>
    Public Property ObjectIDMan() As String
        Get
            Return _objectIDMan
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_objectIDMan,value) Then
                _objectIDMan = value
                OnPropertyChanged("ObjectIDMan")
            End If
        End Set
    End Property

    Private _objectTypeKey As Guid
    <Column("ObjectTypeKey")>
    Public Property ObjectTypeKey() As Guid
        Get
            Return _objectTypeKey
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(_objectTypeKey,value) Then
                _objectTypeKey = value
                OnPropertyChanged("ObjectTypeKey")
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
    ''' Runs after the field is updated, so handlers that read the property see the new value; with
    ''' no subscribers RaiseEvent does nothing. Being Overridable, a subclass can react to every
    ''' change here.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me,New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region


End Class
