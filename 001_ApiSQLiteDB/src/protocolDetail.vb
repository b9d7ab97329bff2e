' Maps a row of tblmProtocolDetails: a dated log entry with integer level, type and sort fields,
' text, description and creator, plus several further Guid columns. As with the other mapped
' classes, each setter writes its private field and raises PropertyChanged with the property name
' only when Object.Equals reports a different value. The event fires after the field is set, so
' handlers read the new value.
Imports System.ComponentModel
Imports SQLite

<Table("tblmProtocolDetails")>
Public Class ProtocolDetail
    Implements INotifyPropertyChanged

    Private _key As Guid
    ''' <summary>
    ''' Primary key; sqlite-net finds the row by this value on update and delete.
    ''' </summary>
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

    Private _protocolKey As Guid
    <Column("ProtocolKey")>
    Public Property ProtocolKey() As Guid
        Get
            Return _protocolKey
        End Get
        Set(ByVal value As Guid)
            ' ProtocolKey is a plain Guid column; nothing here checks that it matches the Key of
            ' any Protocol row.
            If Not Object.Equals(_protocolKey,value) Then
                _protocolKey = value
                OnPropertyChanged("ProtocolKey")
            End If
        End Set
    End Property

    Private _logDate As DateTime
    <Column("LogDate")>
    Public Property LogDate() As DateTime
        Get
            Return _logDate
        End Get
        Set(ByVal value As DateTime)
            ' DateTime equality ignores Kind, so a LogDate differing only between local and UTC
            ' counts as unchanged.
            If Not Object.Equals(_logDate,value) Then
                _logDate = value
                OnPropertyChanged("LogDate")
            End If
        End Set
    End Property

    Private _logLevel As Integer
    <Column("LogLevel")>
    Public Property LogLevel() As Integer
        Get
            Return _logLevel
        End Get
        Set(ByVal value As Integer)
            ' LogLevel, LogType and Sort take any Integer, negatives included, with no range
            ' check; only a different number raises the event.
            If Not Object.Equals(_logLevel,value) Then
                _logLevel = value
                OnPropertyChanged("LogLevel")
            End If
        End Set
    End Property

    Private _logType As Integer
    <Column("LogType")>
    Public Property LogType() As Integer
        Get
            Return _logType
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_logType,value) Then
                _logType = value
                OnPropertyChanged("LogType")
            End If
        End Set
    End Property

    Private _logText As String
    <Column("LogText")>
    Public Property LogText() As String
        Get
            Return _logText
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_logText,value) Then
                _logText = value
                OnPropertyChanged("LogText")
            End If
        End Set
    End Property

    Private _logDesc As String
    <Column("LogDesc")>
    Public Property LogDesc() As String
        Get
            Return _logDesc
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_logDesc,value) Then
                _logDesc = value
                OnPropertyChanged("LogDesc")
            End If
        End Set
    End Property

    Private _creator As String
    <Column("Creator")>
    Public Property Creator() As String
        Get
            Return _creator
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(_creator,value) Then
                _creator = value
                OnPropertyChanged("Creator")
            End If
        End Set
    End Property

    Private _sort As Integer
    ''' <summary>
    ''' The mapping adds no ordering, so SQLite returns rows in Sort order only when a query orders
    ''' by this column.
    ''' </summary>
    <Column("Sort")>
    Public Property Sort() As Integer
        Get
            Return _sort
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(_sort,value) Then
                _sort = value
                OnPropertyChanged("Sort")
            End If
        End Set
    End Property

    Private _tourKey As Guid
    <Column("TourKey")>
    Public Property TourKey() As Guid
        Get
            Return _tourKey
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(_tourKey,value) Then
                _tourKey = value
                OnPropertyChanged("TourKey")
            End If
        End Set
    End Property

    Private _deviceKey As Guid
    <Column("DeviceKey")>
    Public Property DeviceKey() As Guid
        Get
            Return _deviceKey
        End Get
        Set(ByVal value As Guid)
            If Not Object.Equals(_deviceKey,value) Then
                _deviceKey = value
                OnPropertyChanged("DeviceKey")
            End If
        End Set
    End Property

    Private _scanedObjItmKey As Guid
    ''' <summary>
    ''' The Column text decides which SQLite column is read and written, so it must keep this exact
    ''' spelling to match stored data even if the property is renamed.
    ''' </summary>
    <Column("ScanedObjItmKey")>
    Public Property ScanedObjItmKey() As Guid
        Get
            Return _scanedObjItmKey
        End Get
        Set(ByVal value As Guid)
            ' Guids compare by value; an equal key raises no event.
            If Not Object.Equals(_scanedObjItmKey,value) Then
                _scanedObjItmKey = value
                OnPropertyChanged("ScanedObjItmKey")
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
                ' The name passed must equal the property name, or bindings to UserEdited miss the
                ' change.
                OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property

#Region "Implement INotifyPropertyChanged interface"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable so a subclass can observe every accepted change; without subscribers RaiseEvent
    ''' does nothing.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me,New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region


End Class
