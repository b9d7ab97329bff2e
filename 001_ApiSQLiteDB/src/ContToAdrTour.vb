' Maps one row of tblmContToAdrTour to a change-notifying object. The row holds a Guid primary
' key, further Guid references (TourAdrKey, ContTypeKey, two text-code keys and MirrorKey), an
' Integer Amount, two Single prices, several dates and several Boolean flags. As in the other
' table classes, each setter compares old and new values through the shared Object.Equals, writes
' the private field only when they differ, and then raises PropertyChanged with the property's
' name. No member checks values against each other, so rules such as ValidFrom before ValidTo or a
' non-negative Amount are left to the code that fills the object.
Imports System.ComponentModel

<SQLite.Table("tblmContToAdrTour")>
Public Class ContToAdrTour
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Key is the primary key. Like every Guid here it starts as Guid.Empty, and the class assigns
    ''' none itself.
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

    <SQLite.Column("TourAdrKey")>
    Public Property TourAdrKey As Guid
        Get
            Return _tourAdrKey
        End Get
        Set(value As Guid)
            ' TourAdrKey and ContTypeKey are plain Guids with no link to other objects in this
            ' class. An unset reference is Guid.Empty, not Nothing.
            If Not Equals(_tourAdrKey, value) Then
                _tourAdrKey = value
                OnPropertyChanged("TourAdrKey")
            End If
        End Set
    End Property
    Private _tourAdrKey As Guid

    <SQLite.Column("ContTypeKey")>
    Public Property ContTypeKey As Guid
        Get
            Return _contTypeKey
        End Get
        Set(value As Guid)
            If Not Equals(_contTypeKey, value) Then
                _contTypeKey = value
                OnPropertyChanged("ContTypeKey")
            End If
        End Set
    End Property
    Private _contTypeKey As Guid

    <SQLite.Column("Amount")>
    Public Property Amount As Integer
        Get
            Return _amount
        End Get
        Set(value As Integer)
            ' Amount accepts any Integer, including zero and negative values. Only a changed value
            ' raises an event.
            If Not Equals(_amount, value) Then
                _amount = value
                OnPropertyChanged("Amount")
            End If
        End Set
    End Property
    Private _amount As Integer

    <SQLite.Column("ValidFrom")>
    Public Property ValidFrom As Date
        Get
            Return _validFrom
        End Get
        Set(value As Date)
            ' ValidFrom and ValidTo default to Date.MinValue and are compared by ticks only. A
            ' value that differs only in DateTime.Kind is treated as unchanged and raises nothing.
            If Not Equals(_validFrom, value) Then
                _validFrom = value
                OnPropertyChanged("ValidFrom")
            End If
        End Set
    End Property
    Private _validFrom As Date

    <SQLite.Column("ValidTo")>
    Public Property ValidTo As Date
        Get
            Return _validTo
        End Get
        Set(value As Date)
            If Not Equals(_validTo, value) Then
                _validTo = value
                OnPropertyChanged("ValidTo")
            End If
        End Set
    End Property
    Private _validTo As Date

    <SQLite.Column("CleanOnDemand")>
    Public Property CleanOnDemand As Boolean
        Get
            Return _cleanOnDemand
        End Get
        Set(value As Boolean)
            ' CleanOnDemand and CleanNextTime are independent flags, both False on a new instance,
            ' and this class allows both to be True at once.
            If Not Equals(_cleanOnDemand, value) Then
                _cleanOnDemand = value
                OnPropertyChanged("CleanOnDemand")
            End If
        End Set
    End Property
    Private _cleanOnDemand As Boolean

    <SQLite.Column("CleanNextTime")>
    Public Property CleanNextTime As Boolean
        Get
            Return _cleanNextTime
        End Get
        Set(value As Boolean)
            If Not Equals(_cleanNextTime, value) Then
                _cleanNextTime = value
                OnPropertyChanged("CleanNextTime")
            End If
        End Set
    End Property
    Private _cleanNextTime As Boolean

    <SQLite.Column("Price1")>
    Public Property Price1 As Single
        Get
            Return _price1
        End Get
        Set(value As Single)
            ' Single values are compared exactly, with no tolerance. A recomputed price that
            ' differs in the last bit counts as a change, while 0 and -0 compare equal, as does
            ' NaN with NaN, so those assignments raise nothing.
            If Not Equals(_price1, value) Then
                _price1 = value
                OnPropertyChanged("Price1")
            End If
        End Set
    End Property
    Private _price1 As Single

    <SQLite.Column("TextCode1Key")>
    Public Property TextCode1Key As Guid
        Get
            Return _textCode1Key
        End Get
        Set(value As Guid)
            If Not Equals(_textCode1Key, value) Then
                _textCode1Key = value
                OnPropertyChanged("TextCode1Key")
            End If
        End Set
    End Property
    Private _textCode1Key As Guid

    <SQLite.Column("Price2")>
    Public Property Price2 As Single
        Get
            Return _price2
        End Get
        Set(value As Single)
            If Not Equals(_price2, value) Then
                _price2 = value
                OnPropertyChanged("Price2")
            End If
        End Set
    End Property
    Private _price2 As Single

    <SQLite.Column("TextCode2Key")>
    Public Property TextCode2Key As Guid
        Get
            Return _textCode2Key
        End Get
        Set(value As Guid)
            If Not Equals(_textCode2Key, value) Then
                _textCode2Key = value
                OnPropertyChanged("TextCode2Key")
            End If
        End Set
    End Property
    Private _textCode2Key As Guid

    <SQLite.Column("DeputyDate")>
    Public Property DeputyDate As Date
        Get
            Return _deputyDate
        End Get
        Set(value As Date)
            If Not Equals(_deputyDate, value) Then
                _deputyDate = value
                OnPropertyChanged("DeputyDate")
            End If
        End Set
    End Property
    Private _deputyDate As Date

    <SQLite.Column("LastEmptying")>
    Public Property LastEmptying As Date
        Get
            Return _lastEmptying
        End Get
        Set(value As Date)
            ' LastEmptying and DeputyDate use the same ticks-only comparison. An unset date reads
            ' as Date.MinValue rather than Nothing, because Date is a value type.
            If Not Equals(_lastEmptying, value) Then
                _lastEmptying = value
                OnPropertyChanged("LastEmptying")
            End If
        End Set
    End Property
    Private _lastEmptying As Date

    <SQLite.Column("ScanId")>
    Public Property ScanId As String
        Get
            Return _scanId
        End Get
        Set(value As String)
            ' ScanId is a free string. Nothing, empty and differently cased values are all
            ' distinct, so each such swap raises an event.
            If Not Equals(_scanId, value) Then
                _scanId = value
                OnPropertyChanged("ScanId")
            End If
        End Set
    End Property
    Private _scanId As String

    <SQLite.Column("MirrorKey")>
    Public Property MirrorKey As Guid
        Get
            Return _mirrorKey
        End Get
        Set(value As Guid)
            ' MirrorKey is stored as given, and nothing here checks that it differs from Key.
            If Not Equals(_mirrorKey, value) Then
                _mirrorKey = value
                OnPropertyChanged("MirrorKey")
            End If
        End Set
    End Property
    Private _mirrorKey As Guid

    <SQLite.Column("TempLocated")>
    Public Property TempLocated As Boolean
        Get
            Return _tempLocated
        End Get
        Set(value As Boolean)
            If Not Equals(_tempLocated, value) Then
                _tempLocated = value
                OnPropertyChanged("TempLocated")
            End If
        End Set
    End Property
    Private _tempLocated As Boolean

    <SQLite.Column("Replaced")>
    Public Property Replaced As Boolean
        Get
            Return _replaced
        End Get
        Set(value As Boolean)
            ' TempLocated and Replaced are independent Booleans, and neither setter changes the
            ' other.
            If Not Equals(_replaced, value) Then
                _replaced = value
                OnPropertyChanged("Replaced")
            End If
        End Set
    End Property
    Private _replaced As Boolean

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
    ''' All the properties raise their events through this method. A derived class that overrides it
    ''' has to call this base implementation, or no PropertyChanged reaches subscribers.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
