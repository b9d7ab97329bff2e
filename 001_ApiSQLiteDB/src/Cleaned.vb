Imports System.ComponentModel

''' <summary>
''' One row of tblmCleaned: a container cleaning recorded on the device, taken over into tblCleaned
''' on import (matched by HashCode). Setters raise PropertyChanged only on a real change.
''' </summary>
<SQLite.Table("tblmCleaned")>
Public Class Cleaned
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Key is the sqlite-net primary key, so an InsertOrReplace through BaseSQLiteDB overwrites the
    ''' row that has the same Key. A Cleaned that never had Key set carries Guid.Empty, so all such
    ''' objects share one row.
    ''' </summary>
    <SQLite.Column("Key"), SQLite.PrimaryKey()>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set(value As Guid)
            ' Equals here is Object.Equals on two boxed Guids, which compares by value. Assigning
            ' the same Guid again leaves the field alone and raises no PropertyChanged.
            If Not Equals(_key, value) Then
                _key = value
                ' The name is a string literal. If the property is renamed, this literal must be
                ' changed with it, or listeners receive a name that no longer exists.
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each column has a backing field like this one, which the setter writes only after the
    ''' equality test. Code that assigns fields directly bypasses the notification.
    ''' </summary>
    Private _key As Guid

    ''' <summary>
    ''' AdrKey, AdrInvKey, TourKey, ContTypeKey and ContToAdrTourKey follow the same Guid pattern as
    ''' Key. Their defaults are Guid.Empty until they are assigned.
    ''' </summary>
    <SQLite.Column("AdrKey")>
    Public Property AdrKey As Guid
        Get
            Return _adrKey
        End Get
        Set(value As Guid)
            If Not Equals(_adrKey, value) Then
                _adrKey = value
                OnPropertyChanged("AdrKey")
            End If
        End Set
    End Property
    Private _adrKey As Guid

    <SQLite.Column("AdrInvKey")>
    Public Property AdrInvKey As Guid
        Get
            Return _adrInvKey
        End Get
        Set(value As Guid)
            If Not Equals(_adrInvKey, value) Then
                _adrInvKey = value
                OnPropertyChanged("AdrInvKey")
            End If
        End Set
    End Property
    Private _adrInvKey As Guid

    <SQLite.Column("TourKey")>
    Public Property TourKey As Guid
        Get
            Return _tourKey
        End Get
        Set(value As Guid)
            If Not Equals(_tourKey, value) Then
                _tourKey = value
                OnPropertyChanged("TourKey")
            End If
        End Set
    End Property
    Private _tourKey As Guid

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

    <SQLite.Column("ContToAdrTourKey")>
    Public Property ContToAdrTourKey As Guid
        Get
            Return _contToAdrTourKey
        End Get
        Set(value As Guid)
            If Not Equals(_contToAdrTourKey, value) Then
                _contToAdrTourKey = value
                OnPropertyChanged("ContToAdrTourKey")
            End If
        End Set
    End Property
    Private _contToAdrTourKey As Guid

    ''' <summary>
    ''' NbrCleaned is an Integer column; it defaults to 0 when the value is never set.
    ''' </summary>
    <SQLite.Column("NbrCleaned")>
    Public Property NbrCleaned As Integer
        Get
            Return _nbrCleaned
        End Get
        Set(value As Integer)
            ' Boxed Integers are compared by value. For example, setting 3 when the value is
            ' already 3 raises nothing, and setting 4 raises "NbrCleaned" once.
            If Not Equals(_nbrCleaned, value) Then
                _nbrCleaned = value
                OnPropertyChanged("NbrCleaned")
            End If
        End Set
    End Property
    Private _nbrCleaned As Integer

    <SQLite.Column("CleanID")>
    Public Property CleanID As String
        Get
            Return _cleanID
        End Get
        Set(value As String)
            ' String comparison through Object.Equals is ordinal and case-sensitive. Nothing
            ' equals only Nothing, so changing Nothing to "" counts as a change and raises the
            ' event.
            If Not Equals(_cleanID, value) Then
                _cleanID = value
                OnPropertyChanged("CleanID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' CleanID, Creator, HashCode and UserEdited start as Nothing, not "", until they are assigned.
    ''' </summary>
    Private _cleanID As String

    <SQLite.Column("CleanDate")>
    Public Property CleanDate As Date
        Get
            Return _cleanDate
        End Get
        Set(value As Date)
            ' Date.Equals compares ticks only and ignores Kind. A value that differs only in Kind
            ' counts as equal, so the field keeps its old Kind and no event is raised.
            If Not Equals(_cleanDate, value) Then
                _cleanDate = value
                OnPropertyChanged("CleanDate")
            End If
        End Set
    End Property
    Private _cleanDate As Date

    <SQLite.Column("Price1")>
    Public Property Price1 As Single
        Get
            Return _price1
        End Get
        Set(value As Single)
            ' Single.Equals treats NaN as equal to NaN, so assigning NaN over NaN raises nothing.
            ' The comparison is exact: 1.0 and 1.0000001 count as different.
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

    ''' <summary>
    ''' DistancePricing and CleanedOnly are Boolean columns that default to False. Only an actual
    ''' flip of the value raises PropertyChanged.
    ''' </summary>
    <SQLite.Column("DistancePricing")>
    Public Property DistancePricing As Boolean
        Get
            Return _distancePricing
        End Get
        Set(value As Boolean)
            If Not Equals(_distancePricing, value) Then
                _distancePricing = value
                OnPropertyChanged("DistancePricing")
            End If
        End Set
    End Property
    Private _distancePricing As Boolean

    ''' <summary>
    ''' DistancePrice is stored as Single, like Price1 and Price2. Values are kept at single
    ''' precision in the object before they reach the SQLite file.
    ''' </summary>
    <SQLite.Column("DistancePrice")>
    Public Property DistancePrice As Single
        Get
            Return _distancePrice
        End Get
        Set(value As Single)
            If Not Equals(_distancePrice, value) Then
                _distancePrice = value
                OnPropertyChanged("DistancePrice")
            End If
        End Set
    End Property
    Private _distancePrice As Single

    <SQLite.Column("CleanedOnly")>
    Public Property CleanedOnly As Boolean
        Get
            Return _cleanedOnly
        End Get
        Set(value As Boolean)
            If Not Equals(_cleanedOnly, value) Then
                _cleanedOnly = value
                OnPropertyChanged("CleanedOnly")
            End If
        End Set
    End Property
    Private _cleanedOnly As Boolean

    <SQLite.Column("Creator")>
    Public Property Creator As String
        Get
            Return _creator
        End Get
        Set(value As String)
            If Not Equals(_creator, value) Then
                _creator = value
                OnPropertyChanged("Creator")
            End If
        End Set
    End Property
    Private _creator As String

    ''' <summary>
    ''' HashCode is an ordinary column with no index or uniqueness attribute here. Two rows can hold
    ''' the same HashCode in this table.
    ''' </summary>
    <SQLite.Column("HashCode")>
    Public Property HashCode As String
        Get
            Return _hashCode
        End Get
        Set(value As String)
            ' This follows the same ordinal string rule as CleanID. A HashCode that differs only
            ' in letter case counts as a change.
            If Not Equals(_hashCode, value) Then
                _hashCode = value
                OnPropertyChanged("HashCode")
            End If
        End Set
    End Property
    Private _hashCode As String

    ''' <summary>
    ''' CompanyNr is an Integer column and defaults to 0 when never set.
    ''' </summary>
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

    ''' <summary>
    ''' DateEdited is not filled automatically. It keeps the value the caller assigns, or Date's
    ''' default when nothing is assigned.
    ''' </summary>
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

    ''' <summary>
    ''' Every setter raises this event through OnPropertyChanged, and only after the backing field
    ''' has already been updated.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' This method is overridable, so a subclass can intercept every change notification in one
    ''' place. An override that does not call the base method stops the event entirely.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so setting properties on an object
        ' with no listeners is allowed.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
