' Represents one row of the tblmTours table, mapped by sqlite-net attributes with Key as primary
' key. Each column property stores its value in a private field and raises PropertyChanged only
' when the new value differs, so bound views get no redundant events. Each instance also keeps the
' SqLiteDbManager obtained when it is built, and uses its SQLiteDB to load the tour's address
' assignments and status info on first access, then caches both. ToString combines code, name and
' a status label from that info, so Key must be set before ToursAdrs, Info or ToString are first
' read.
Imports SQLite
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Text
<TableAttribute("tblmTours")>
Public Class Tour
    Implements INotifyPropertyChanged
    Private _key As Guid
    <SQLite.ColumnAttribute("Key")>
    <PrimaryKey>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set
            ' Object.Equals compares the boxed values, so assigning an equal Guid leaves the field
            ' untouched and raises no event; every setter in the class follows this pattern.
            If Not Object.Equals(_key, Value) Then
                _key = Value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    Private _tourCode As String
    <SQLite.ColumnAttribute("TourCode")>
    Public Property TourCode As String
        Get
            Return _tourCode
        End Get
        Set
            If Not Object.Equals(_tourCode, Value) Then
                _tourCode = Value
                OnPropertyChanged("TourCode")
            End If
        End Set
    End Property
    Private _tourName As String
    <SQLite.ColumnAttribute("TourName")>
    Public Property TourName As String
        Get
            Return _tourName
        End Get
        Set
            If Not Object.Equals(_tourName, Value) Then
                _tourName = Value
                OnPropertyChanged("TourName")
            End If
        End Set
    End Property
    Private _tourTypeKey As Guid
    <SQLite.ColumnAttribute("TourTypeKey")>
    Public Property TourTypeKey As Guid
        Get
            Return _tourTypeKey
        End Get
        Set
            If Not Object.Equals(_tourTypeKey, Value) Then
                _tourTypeKey = Value
                OnPropertyChanged("TourTypeKey")
            End If
        End Set
    End Property
    Private _tourActive As Boolean
    <SQLite.ColumnAttribute("TourActive")>
    Public Property TourActive As Boolean
        Get
            Return _tourActive
        End Get
        Set
            If Not Object.Equals(_tourActive, Value) Then
                _tourActive = Value
                OnPropertyChanged("TourActive")
            End If
        End Set
    End Property
    Private _periodKey As Guid
    <SQLite.ColumnAttribute("PeriodKey")>
    Public Property PeriodKey As Guid
        Get
            Return _periodKey
        End Get
        Set
            If Not Object.Equals(_periodKey, Value) Then
                _periodKey = Value
                OnPropertyChanged("PeriodKey")
            End If
        End Set
    End Property
    Private _digital As Boolean
    <SQLite.ColumnAttribute("Digital")>
    Public Property Digital As Boolean
        Get
            Return _digital
        End Get
        Set
            If Not Object.Equals(_digital, Value) Then
                _digital = Value
                OnPropertyChanged("Digital")
            End If
        End Set
    End Property
    Private _carKey As Guid
    <SQLite.ColumnAttribute("CarKey")>
    Public Property CarKey As Guid
        Get
            Return _carKey
        End Get
        Set
            If Not Object.Equals(_carKey, Value) Then
                _carKey = Value
                OnPropertyChanged("CarKey")
            End If
        End Set
    End Property
    Private _driverKey As Guid
    <SQLite.ColumnAttribute("DriverKey")>
    Public Property DriverKey As Guid
        Get
            Return _driverKey
        End Get
        Set
            If Not Object.Equals(_driverKey, Value) Then
                _driverKey = Value
                OnPropertyChanged("DriverKey")
            End If
        End Set
    End Property
    Private _digitalTypeKey As Guid
    <SQLite.ColumnAttribute("DigitalTypeKey")>
    Public Property DigitalTypeKey As Guid
        Get
            Return _digitalTypeKey
        End Get
        Set
            If Not Object.Equals(_digitalTypeKey, Value) Then
                _digitalTypeKey = Value
                OnPropertyChanged("DigitalTypeKey")
            End If
        End Set
    End Property
    Private _digitalIdent As String
    <SQLite.ColumnAttribute("DigitalIdent")>
    Public Property DigitalIdent As String
        Get
            Return _digitalIdent
        End Get
        Set
            If Not Object.Equals(_digitalIdent, Value) Then
                _digitalIdent = Value
                OnPropertyChanged("DigitalIdent")
            End If
        End Set
    End Property
    Private _desc As String
    <SQLite.ColumnAttribute("Desc")>
    Public Property Desc As String
        Get
            Return _desc
        End Get
        Set
            If Not Object.Equals(_desc, Value) Then
                _desc = Value
                OnPropertyChanged("Desc")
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
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Each setter passes its own property name as a string literal, so renaming a property means
    ''' changing that string too. Being Protected Overridable, it can be overridden in a derived
    ''' class to act on each change.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    ''' <summary>
    ''' sqlite-net needs a public parameterless constructor to create instances when it reads rows.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The initializer runs for every instance, including each one created by a query, so every
    ''' Tour calls CreateInstance once.
    ''' </summary>
    Private ReadOnly _SqLiteDbManager As SqLiteDbManager = SqLiteDbManager.CreateInstance
    Public ReadOnly Property SqLiteDbManager As SqLiteDbManager
        Get
            Return _SqLiteDbManager
        End Get
    End Property
    Private _ToursAdrs As ObservableCollection(Of ToursAdr)
    Public ReadOnly Property ToursAdrs As ObservableCollection(Of ToursAdr)
        Get
            ' Loaded on the first read with the Key current at that moment, then cached. Changing
            ' Key afterwards does not reload the list, and if the lookup returns Nothing, the next
            ' read queries again.
            If _ToursAdrs Is Nothing Then _ToursAdrs = SqLiteDbManager.SQLiteDB.GetToursAdrs(Key)
            Return _ToursAdrs
        End Get
    End Property

    Private _info As TourInfo
    Public ReadOnly Property Info As TourInfo
        Get
            ' VB is case-insensitive, so key here is the Key property; the same caching rules as
            ' ToursAdrs apply.
            If _info Is Nothing Then _info = SqLiteDbManager.SQLiteDB.GetTourInfo(key)
            Return _info
        End Get
    End Property
    ''' <summary>
    ''' Produces "code - name" plus a status suffix: TourCode "T1", TourName "Nord" and Info.Status
    ''' 1 give "T1 - Nord (In Arbeit)". Any other status, or a missing Info, adds nothing. Reading
    ''' Info here may query the database the first time.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        sb.Append(TourCode)
        sb.Append(" - ")
        sb.Append(TourName)
        If Info IsNot Nothing Then
            Select Case Info.Status
                Case 1
                    sb.Append(" (")
                    sb.Append("In Arbeit")
                    sb.Append(")")
                Case 2
                    sb.Append(" (")
                    sb.Append("Abgeshlossen")
                    sb.Append(")")
                Case 3
                    sb.Append(" (")
                    sb.Append("Abgeschlossen mit Fehler")
                    sb.Append(")")
            End Select
        End If
        Return sb.ToString()
    End Function
End Class
