' Represents one row of tblmSettings: a named setting keyed by a Guid, with its Value stored as
' text next to an integer DataType code, an InternalId and Notes. Each setter writes its backing
' field and raises PropertyChanged only when Object.Equals reports a different value, so bindings
' see each real change once and repeated assignments stay silent.
Imports System.ComponentModel
Imports SQLite

''' <summary>
''' Einstellungen
''' </summary>
<Table("tblmSettings")>
Public Class Setting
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

    Private _internalId As Integer
    <Column("InternalId")>
    Public Property InternalId As Integer
        Get
            Return Me._internalId
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._internalId, value) Then
                Me._internalId = value
                Me.OnPropertyChanged("InternalId")
            End If
        End Set
    End Property

    Private _name As String
    <Column("Name")>
    Public Property Name As String
        Get
            Return Me._name
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._name, value) Then
                Me._name = value
                Me.OnPropertyChanged("Name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Value is always held as a String, whatever DataType says; nothing in this class converts or
    ''' checks it against DataType.
    ''' </summary>
    Private _value As String
    <Column("Value")>
    Public Property Value As String
        Get
            Return Me._value
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._value, value) Then
                Me._value = value
                Me.OnPropertyChanged("Value")
            End If
        End Set
    End Property

    Private _dataType As Integer
    <Column("DataType")>
    Public Property DataType As Integer
        Get
            Return Me._dataType
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._dataType, value) Then
                Me._dataType = value
                Me.OnPropertyChanged("DataType")
            End If
        End Set
    End Property

    Private _notes As String
    <Column("Notes")>
    Public Property Notes As String
        Get
            Return Me._notes
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._notes, value) Then
                Me._notes = value
                Me.OnPropertyChanged("Notes")
            End If
        End Set
    End Property
    ' Public event.
    Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Only raiser of PropertyChanged here; with no subscribers the RaiseEvent does nothing, and it
    ''' is Overridable so a derived class can react to or extend each notification.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
