' Maps a row of tblmProtocols: a protocol date, text, description, a Boolean flag and a byte-array
' picture, alongside company and edit-tracking columns. Every setter guards with Object.Equals and
' raises PropertyChanged with the property name only on a change, so bindings see one notification
' per real update.
Imports System.ComponentModel
Imports SQLite

<Table("tblmProtocols")>
Public Class Protocol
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

    Private _protocolTypeKey As Guid
    <Column("ProtocolTypeKey")>
    Public Property ProtocolTypeKey() As Guid
        Get
            Return _protocolTypeKey
        End Get
        Set(ByVal value As Guid)
            ' ProtocolTypeKey is stored as a plain Guid; nothing in this mapping ties it to a row
            ' of another table.
            If Not Object.Equals(_protocolTypeKey,value) Then
                _protocolTypeKey = value
                OnPropertyChanged("ProtocolTypeKey")
            End If
        End Set
    End Property

    Private _protocolDate As DateTime
    <Column("ProtocolDate")>
    Public Property ProtocolDate() As DateTime
        Get
            Return _protocolDate
        End Get
        Set(ByVal value As DateTime)
            If Not Object.Equals(_protocolDate,value) Then
                _protocolDate = value
                OnPropertyChanged("ProtocolDate")
            End If
        End Set
    End Property

    Private _protocol As String
    ''' <summary>
    ''' The column is named Protocol while the property is ProtocolText. sqlite-net uses the Column
    ''' attribute, so the database keeps the column name while change events carry the property
    ''' name.
    ''' </summary>
    <Column("Protocol")>
    Public Property ProtocolText() As String
        Get
            Return _protocol
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_protocol,value) Then
                _protocol = value
                ' This must stay ProtocolText, not the column name Protocol, because a binding to
                ' ProtocolText ignores notifications for any other name.
                OnPropertyChanged("ProtocolText")
            End If
        End Set
    End Property

    Private _protocolPic As Byte()
    <Column("ProtocolPic")>
    Public Property ProtocolPic() As Byte()
        Get
            Return _protocolPic
        End Get
        Set(ByVal value As Byte())
            ' For a Byte() Object.Equals compares references, not contents. Assigning a new array
            ' with identical bytes raises the event, while changing bytes inside the array already
            ' held never passes through the setter and raises nothing.
            If Not Object.Equals(_protocolPic,value) Then
                _protocolPic = value
                OnPropertyChanged("ProtocolPic")
            End If
        End Set
    End Property

    Private _protocolDesc As String
    <Column("ProtocolDesc")>
    Public Property ProtocolDesc() As String
        Get
            Return _protocolDesc
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_protocolDesc,value) Then
                _protocolDesc = value
                OnPropertyChanged("ProtocolDesc")
            End If
        End Set
    End Property

    Private _protocolSource As Boolean
    <Column("ProtocolSource")>
    Public Property ProtocolSource() As Boolean
        Get
            Return _protocolSource
        End Get
        Set(ByVal value As Boolean)
            ' The boxed Booleans compare by value, so only a flip between True and False raises
            ' the event.
            If Not Object.Equals(_protocolSource,value) Then
                _protocolSource = value
                OnPropertyChanged("ProtocolSource")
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
    ''' Handlers run after the field is written, so they read the new value.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me,New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region


End Class
