' Represents one row of the tblmTourToAdr table, which links a tour to an address, mapped by
' sqlite-net attributes with Key as primary key. Column setters raise PropertyChanged only on a
' real change. Each instance keeps the SqLiteDbManager obtained at construction and lazily loads,
' then caches, its Tour through TourKey, its Address through AdrKey and its ContToAdrTours through
' its own Key. The collection-site flags drive IsMultiLocation, IsLoadLocation and the ToString
' label, which Info exposes in full and ShortInfo only as the address part.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports SQLite
Imports System.Text

<TableAttribute("tblmTourToAdr")>
Public Class ToursAdr
    Implements INotifyPropertyChanged
    Private _key As Guid
    <SQLite.ColumnAttribute("Key")>
    <PrimaryKey>
    Public Property Key As Guid
        Get
            Return _key
        End Get
        Set
            ' Object.Equals on the boxed values means reassigning the same Guid raises no event;
            ' every setter in this class follows this pattern.
            If Not Object.Equals(_key, Value) Then
                _key = Value
                OnPropertyChanged("Key")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read by the Address loader. Set it before Address is first read, because the loaded object
    ''' is cached and not refreshed when this changes.
    ''' </summary>
    Private _adrKey As Guid
    <SQLite.ColumnAttribute("AdrKey")>
    Public Property AdrKey As Guid
        Get
            Return _adrKey
        End Get
        Set
            If Not Object.Equals(_adrKey, Value) Then
                _adrKey = Value
                OnPropertyChanged("AdrKey")
            End If
        End Set
    End Property
    Private _adrInvKey As Guid
    <SQLite.ColumnAttribute("AdrInvKey")>
    Public Property AdrInvKey As Guid
        Get
            Return _adrInvKey
        End Get
        Set
            If Not Object.Equals(_adrInvKey, Value) Then
                _adrInvKey = Value
                OnPropertyChanged("AdrInvKey")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read by the Tour loader, under the same caching rule as AdrKey.
    ''' </summary>
    Private _tourKey As Guid
    <SQLite.ColumnAttribute("TourKey")>
    Public Property TourKey As Guid
        Get
            Return _tourKey
        End Get
        Set
            If Not Object.Equals(_tourKey, Value) Then
                _tourKey = Value
                OnPropertyChanged("TourKey")
            End If
        End Set
    End Property
    Private _isActive As Boolean
    <SQLite.ColumnAttribute("IsActive")>
    Public Property IsActive As Boolean
        Get
            Return _isActive
        End Get
        Set
            If Not Object.Equals(_isActive, Value) Then
                _isActive = Value
                OnPropertyChanged("IsActive")
            End If
        End Set
    End Property
    Private _cleaningOnly As Boolean
    <SQLite.ColumnAttribute("CleaningOnly")>
    Public Property CleaningOnly As Boolean
        Get
            Return _cleaningOnly
        End Get
        Set
            If Not Object.Equals(_cleaningOnly, Value) Then
                _cleaningOnly = Value
                OnPropertyChanged("CleaningOnly")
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
    Private _collectionSiteMngt As Boolean
    <SQLite.ColumnAttribute("CollectionSiteMngt")>
    Public Property CollectionSiteMngt As Boolean
        Get
            Return _collectionSiteMngt
        End Get
        Set
            If Not Object.Equals(_collectionSiteMngt, Value) Then
                _collectionSiteMngt = Value
                OnPropertyChanged("CollectionSiteMngt")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Checked together with CollectionSiteMngt. It decides IsMultiLocation and, in ToString, takes
    ''' priority over the scan id and the load-location label.
    ''' </summary>
    Private _isCollectionSite As Boolean
    <SQLite.ColumnAttribute("IsCollectionSite")>
    Public Property IsCollectionSite As Boolean
        Get
            Return _isCollectionSite
        End Get
        Set
            If Not Object.Equals(_isCollectionSite, Value) Then
                _isCollectionSite = Value
                OnPropertyChanged("IsCollectionSite")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A separate flag from IsCollectionSite; IsLoadLocation reads it, but ToString does not.
    ''' </summary>
    Private _collectionSiteIs As Boolean
    <SQLite.ColumnAttribute("CollectionSiteIs")>
    Public Property CollectionSiteIs As Boolean
        Get
            Return _collectionSiteIs
        End Get
        Set
            If Not Object.Equals(_collectionSiteIs, Value) Then
                _collectionSiteIs = Value
                OnPropertyChanged("CollectionSiteIs")
            End If
        End Set
    End Property
    Private _collectionSiteKey As Guid
    <SQLite.ColumnAttribute("CollectionSiteKey")>
    Public Property CollectionSiteKey As Guid
        Get
            Return _collectionSiteKey
        End Get
        Set
            If Not Object.Equals(_collectionSiteKey, Value) Then
                _collectionSiteKey = Value
                OnPropertyChanged("CollectionSiteKey")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shown in ToString only for a managed entry that is not itself a collection site, and only
    ''' when it is not blank.
    ''' </summary>
    Private _scanId As String
    <SQLite.ColumnAttribute("ScanId")>
    Public Property ScanId As String
        Get
            Return _scanId
        End Get
        Set
            If Not Object.Equals(_scanId, Value) Then
                _scanId = Value
                OnPropertyChanged("ScanId")
            End If
        End Set
    End Property
    Private _distancePricing As Boolean
    <SQLite.ColumnAttribute("DistancePricing")>
    Public Property DistancePricing As Boolean
        Get
            Return _distancePricing
        End Get
        Set
            If Not Object.Equals(_distancePricing, Value) Then
                _distancePricing = Value
                OnPropertyChanged("DistancePricing")
            End If
        End Set
    End Property
    Private _distancePrice As Single
    <SQLite.ColumnAttribute("DistancePrice")>
    Public Property DistancePrice As Single
        Get
            Return _distancePrice
        End Get
        Set
            ' For a boxed Single, Object.Equals treats NaN as equal to NaN, so assigning NaN twice
            ' raises only one event.
            If Not Object.Equals(_distancePrice, Value) Then
                _distancePrice = Value
                OnPropertyChanged("DistancePrice")
            End If
        End Set
    End Property
    Private _sortOrder As Integer
    <SQLite.ColumnAttribute("SortOrder")>
    Public Property SortOrder As Integer
        Get
            Return _sortOrder
        End Get
        Set
            If Not Object.Equals(_sortOrder, Value) Then
                _sortOrder = Value
                OnPropertyChanged("SortOrder")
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
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    ''' <summary>
    ''' sqlite-net needs this public parameterless constructor to build instances from rows.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Initialized per instance, so every row read from the database calls CreateInstance once.
    ''' </summary>
    Private ReadOnly _SqLiteDbManager As SqLiteDbManager = SqLiteDbManager.CreateInstance
    Public ReadOnly Property SqLiteDbManager As SqLiteDbManager
        Get
            Return _SqLiteDbManager
        End Get
    End Property
    Private _Tour As Tour
    Public ReadOnly Property Tour As Tour
        Get
            ' Queried on first read and cached; a Nothing result is not kept, so each later read
            ' queries again.
            If _Tour Is Nothing Then _Tour = SqLiteDbManager.SQLiteDB.GetTour(TourKey)
            Return _Tour
        End Get
    End Property
    Private _Address As Address
    Public ReadOnly Property Address As Address
        Get
            If _Address Is Nothing Then _Address = SqLiteDbManager.SQLiteDB.GetAddress(AdrKey)
            Return _Address
        End Get
    End Property
    Private _ContToAdrTours As ObservableCollection(Of ContToAdrTour)
    Public ReadOnly Property ContToAdrTours As ObservableCollection(Of ContToAdrTour)
        Get
            ' Looked up with this row's own Key, not TourKey or AdrKey.
            If _ContToAdrTours Is Nothing Then _ContToAdrTours = SqLiteDbManager.SQLiteDB.GetContToAdrTours(Key)
            Return _ContToAdrTours
        End Get
    End Property

    ''' <summary>
    ''' Returns the full ToString label, so reading it can trigger the Address load.
    ''' </summary>
    Public ReadOnly Property Info As String
        Get
            Return ToString()
        End Get
    End Property
    ''' <summary>
    ''' True only when CollectionSiteMngt and IsCollectionSite are both set. The flags are
    ''' independent columns, so this and IsLoadLocation can both be True for one row.
    ''' </summary>
    Public ReadOnly Property IsMultiLocation As Boolean
        Get
            If CollectionSiteMngt AndAlso IsCollectionSite = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsLoadLocation As Boolean
        Get
            If CollectionSiteMngt AndAlso CollectionSiteIs = True Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only the address text, empty when no address is found; unlike ToString, it adds no scan id
    ''' or location suffix.
    ''' </summary>
    Public ReadOnly Property ShortInfo As String
        Get
            Dim sb As New StringBuilder
            If Address IsNot Nothing Then sb.Append(Address.ToString())
            Return sb.ToString()
        End Get
    End Property
    ''' <summary>
    ''' Builds the label in three cases. Without collection-site management it is the address plus
    ''' the single-location text; with management and IsCollectionSite it is the address plus the
    ''' multi-location text. Otherwise it is the address, an optional scan id and the load-location
    ''' text, whatever CollectionSiteIs holds. For example, address text "A" and ScanId "42" in the
    ''' last case give "A - ID: 42" followed by the load-location text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder

        If Address IsNot Nothing Then
            sb.Append(Address.ToString())
        End If

        If CollectionSiteMngt Then
            If IsCollectionSite Then
                sb.Append(SQLiteDBStrings.ToursAdr_ToString_MultiLocation)
            Else
                If Not String.IsNullOrWhiteSpace(ScanId) Then
                    ' The separator is added only after existing address text, so a missing
                    ' address gives "ID: 42" with no leading dash.
                    If sb.Length > 0 Then sb.Append(" - ")
                    sb.Append("ID: ")
                    sb.Append(ScanId)
                End If
                sb.Append(SQLiteDBStrings.ToursAdr_ToString_Loadlocation)
            End If
        Else
            sb.Append(SQLiteDBStrings.ToursAdr_ToString_Singlelocation)
        End If
        Return sb.ToString()
    End Function
End Class
