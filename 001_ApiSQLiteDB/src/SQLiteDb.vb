' Wraps the inherited SQLite connection with cached table snapshots, typed settings and key
' lookups for tours and their addresses. Each table property reads its whole table into an
' ObservableCollection on first use and keeps that snapshot until ResetCollections drops every
' cache. Settings are rows in tblmSettings: LoadSettings copies them into private fields once per
' instance, started by OnDBConnected or by three of the getters. Any setter that sees a changed
' value writes its row and commits at once. Most lookups query the database directly, but GetTour
' searches the cached Tours collection.
Imports System.Collections.ObjectModel
Imports SQLite

Public Class SQLiteDb
  Inherits BaseSQLiteDB


#Region " Sammlungen "

  Public Sub New(path As String)
    MyBase.New(path)
  End Sub


  ''' <summary>
  ''' Lazy cache for tblmAddresses. All the table properties below follow the same pattern: the
  ''' first Get runs a full SELECT and copies the rows into a new ObservableCollection. Later Gets
  ''' return that same in-memory snapshot, so rows written to the database afterwards stay invisible
  ''' until ResetCollections clears the field. Adding to or removing from the collection does not
  ''' touch the table.
  ''' </summary>
  Private _addresses As ObservableCollection(Of Address)
  Public ReadOnly Property Addresses() As ObservableCollection(Of Address)
    Get
      If _addresses Is Nothing Then
        _addresses = New ObservableCollection(Of Address)(Database.Query(Of Address)("SELECT * FROM tblmAddresses"))
      End If
      Return _addresses
    End Get
  End Property

  Private _cleaneds As ObservableCollection(Of Cleaned)
  Public ReadOnly Property Cleaneds() As ObservableCollection(Of Cleaned)
    Get
      If _cleaneds Is Nothing Then
        _cleaneds = New ObservableCollection(Of Cleaned)(Database.Query(Of Cleaned)("SELECT * FROM tblmCleaned"))
      End If
      Return _cleaneds
    End Get
  End Property

  Private _cleanedStatistics As ObservableCollection(Of CleanedStatistic)
  Public ReadOnly Property CleanedStatistics() As ObservableCollection(Of CleanedStatistic)
    Get
      If _cleanedStatistics Is Nothing Then
        _cleanedStatistics = New ObservableCollection(Of CleanedStatistic)(Database.Query(Of CleanedStatistic)("SELECT * FROM tblmCleanedStatistics"))
      End If
      Return _cleanedStatistics
    End Get
  End Property

  Private _contToAdrTours As ObservableCollection(Of ContToAdrTour)
  Public ReadOnly Property ContToAdrTours() As ObservableCollection(Of ContToAdrTour)
    Get
      If _contToAdrTours Is Nothing Then
        _contToAdrTours = New ObservableCollection(Of ContToAdrTour)(Database.Query(Of ContToAdrTour)("SELECT * FROM tblmContToAdrTour"))
      End If
      Return _contToAdrTours
    End Get
  End Property

  Private _digitalTypes As ObservableCollection(Of DigitalType)
  Public ReadOnly Property DigitalTypes() As ObservableCollection(Of DigitalType)
    Get
      If _digitalTypes Is Nothing Then
        _digitalTypes = New ObservableCollection(Of DigitalType)(Database.Query(Of DigitalType)("SELECT * FROM tblmDigitalTypes"))
      End If
      Return _digitalTypes
    End Get
  End Property

  Private _objectItems As ObservableCollection(Of ObjectItem)
  Public ReadOnly Property ObjectItems() As ObservableCollection(Of ObjectItem)
    Get
      If _objectItems Is Nothing Then
        _objectItems = New ObservableCollection(Of ObjectItem)(Database.Query(Of ObjectItem)("SELECT * FROM tblmObjectItems"))
      End If
      Return _objectItems
    End Get
  End Property

  Private _objectTypes As ObservableCollection(Of ObjectType)
  Public ReadOnly Property ObjectTypes() As ObservableCollection(Of ObjectType)
    Get
      If _objectTypes Is Nothing Then
        _objectTypes = New ObservableCollection(Of ObjectType)(Database.Query(Of ObjectType)("SELECT * FROM tblmObjectTypes"))
      End If
      Return _objectTypes
    End Get
  End Property

  Private _protocolDetails As ObservableCollection(Of ProtocolDetail)
  Public ReadOnly Property ProtocolDetails() As ObservableCollection(Of ProtocolDetail)
    Get
      If _protocolDetails Is Nothing Then
        _protocolDetails = New ObservableCollection(Of ProtocolDetail)(Database.Query(Of ProtocolDetail)("SELECT * FROM tblmProtocolDetails"))
      End If
      Return _protocolDetails
    End Get
  End Property

  Private _protocols As ObservableCollection(Of Protocol)
  Public ReadOnly Property Protocols() As ObservableCollection(Of Protocol)
    Get
      If _protocols Is Nothing Then
        _protocols = New ObservableCollection(Of Protocol)(Database.Query(Of Protocol)("SELECT * FROM tblmProtocols"))
      End If
      Return _protocols
    End Get
  End Property

  Private _scanedObjectItems As ObservableCollection(Of ScanedObjectItem)
  Public ReadOnly Property ScanedObjectItems() As ObservableCollection(Of ScanedObjectItem)
    Get
      If _scanedObjectItems Is Nothing Then
        _scanedObjectItems = New ObservableCollection(Of ScanedObjectItem)(Database.Query(Of ScanedObjectItem)("SELECT * FROM tblmScanedObjectItems"))
      End If
      Return _scanedObjectItems
    End Get
  End Property

  ''' <summary>
  ''' Besides being a public table view, this cache is what the settings code searches and extends.
  ''' The first UpdateSetting or GetSettingValue call against the database therefore loads the whole
  ''' settings table.
  ''' </summary>
  Private _settings As ObservableCollection(Of Setting)
  Public ReadOnly Property Settings() As ObservableCollection(Of Setting)
    Get
      If _settings Is Nothing Then
        _settings = New ObservableCollection(Of Setting)(Database.Query(Of Setting)("SELECT * FROM tblmSettings"))
      End If
      Return _settings
    End Get
  End Property

  Private _tourInfos As ObservableCollection(Of TourInfo)
  Public ReadOnly Property TourInfos() As ObservableCollection(Of TourInfo)
    Get
      If _tourInfos Is Nothing Then
        _tourInfos = New ObservableCollection(Of TourInfo)(Database.Query(Of TourInfo)("SELECT * FROM tblmTourInfo"))
      End If
      Return _tourInfos
    End Get
  End Property

  Private _tours As ObservableCollection(Of Tour)
  Public ReadOnly Property Tours() As ObservableCollection(Of Tour)
    Get
      If _tours Is Nothing Then
        _tours = New ObservableCollection(Of Tour)(Database.Query(Of Tour)("SELECT * FROM tblmTours"))
      End If
      Return _tours
    End Get
  End Property

  Private _toursAdrs As ObservableCollection(Of ToursAdr)
  Public ReadOnly Property ToursAdrs() As ObservableCollection(Of ToursAdr)
    Get
      If _toursAdrs Is Nothing Then
        _toursAdrs = New ObservableCollection(Of ToursAdr)(Database.Query(Of ToursAdr)("SELECT * FROM tblmTourToAdr"))
      End If
      Return _toursAdrs
    End Get
  End Property

  Private _tourTypes As ObservableCollection(Of TourType)
  Public ReadOnly Property TourTypes() As ObservableCollection(Of TourType)
    Get
      If _tourTypes Is Nothing Then
        _tourTypes = New ObservableCollection(Of TourType)(Database.Query(Of TourType)("SELECT * FROM tblmTourTypes"))
      End If
      Return _tourTypes
    End Get
  End Property

  ''' <summary>
  ''' Drops all fifteen cached snapshots so the next access to each property re-reads its table.
  ''' isSettingsLoaded and the setting fields are left as they are, so the settings properties keep
  ''' their values and are not reloaded from the table.
  ''' </summary>
  Public Sub ResetCollections()
    If _addresses IsNot Nothing Then _addresses = Nothing
    If _cleaneds IsNot Nothing Then _cleaneds = Nothing
    If _cleanedStatistics IsNot Nothing Then _cleanedStatistics = Nothing
    If _contToAdrTours IsNot Nothing Then _contToAdrTours = Nothing
    If _digitalTypes IsNot Nothing Then _digitalTypes = Nothing
    If _objectItems IsNot Nothing Then _objectItems = Nothing
    If _objectTypes IsNot Nothing Then _objectTypes = Nothing
    If _protocolDetails IsNot Nothing Then _protocolDetails = Nothing
    If _protocols IsNot Nothing Then _protocols = Nothing
    If _scanedObjectItems IsNot Nothing Then _scanedObjectItems = Nothing
    If _settings IsNot Nothing Then _settings = Nothing
    If _tourInfos IsNot Nothing Then _tourInfos = Nothing
    If _tours IsNot Nothing Then _tours = Nothing
    If _toursAdrs IsNot Nothing Then _toursAdrs = Nothing
    If _tourTypes IsNot Nothing Then _tourTypes = Nothing
  End Sub

#End Region

#Region " CreateTables "


  ''' <summary>
  ''' CreateTable is called once per mapped row type, which covers all fifteen types that have a
  ''' cached property above. For each type, the table is created from the class mapping if it does
  ''' not exist yet. The connection is then handed to Disconnect, so callers must reconnect before
  ''' using any other member.
  ''' </summary>
  Public Sub CreateTables()
    Database.CreateTable(Of Address)()
    Database.CreateTable(Of Cleaned)()
    Database.CreateTable(Of CleanedStatistic)()
    Database.CreateTable(Of ContToAdrTour)()
    Database.CreateTable(Of DigitalType)()
    Database.CreateTable(Of ObjectItem)()
    Database.CreateTable(Of ObjectType)()
    Database.CreateTable(Of ProtocolDetail)()
    Database.CreateTable(Of Protocol)()
    Database.CreateTable(Of ScanedObjectItem)()
    Database.CreateTable(Of Setting)()
    Database.CreateTable(Of TourInfo)()
    Database.CreateTable(Of Tour)()
    Database.CreateTable(Of ToursAdr)()
    Database.CreateTable(Of TourType)()

    Me.Disconnect()
  End Sub

#End Region

#Region " Settings "

  ''' <summary>
  ''' Backing fields for the settings properties. They hold the type defaults (0, Nothing, False,
  ''' Date.MinValue) until LoadSettings has filled them from tblmSettings.
  ''' </summary>
  Private _CompanyNr As Integer
  Private _DeviceName As String
  Private _DataImported As Boolean
  Private _DataImportedDate As Date
  Private _DeactivateScanEmptyCont As Boolean
  Private _AllowOverwritingData As Boolean
  Private _NoReplaceTimelimitLow As Integer
  Private _NoReplaceTimelimitHigh As Integer
  Private _ActivateLogFile As Boolean
  Private _AllowDeleteScanId As Boolean


  ''' <summary>
  ''' Unlike DeviceName, DataImported and DataImportedDate, this getter and the last six getters do
  ''' not call LoadSettings. They rely on OnDBConnected or one of those three getters having loaded
  ''' the fields first. The setter writes the row through UpdateSetting before updating the field,
  ''' and only when Equals reports a change.
  ''' </summary>
  Public Property CompanyNr As Integer
    Get
      Return _CompanyNr
    End Get
    Set(value As Integer)
      If Equals(_CompanyNr, value) = False Then
        UpdateSetting(InternalId.CompanyNr, value)
        _CompanyNr = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Reading this property loads all settings on first use, so it is correct even if OnDBConnected
  ''' has not run yet. A new value is persisted and committed before the field changes.
  ''' </summary>
  Public Property DeviceName As String
    Get
      LoadSettings()
      Return _DeviceName
    End Get
    Set(value As String)
      If Equals(_DeviceName, value) = False Then
        UpdateSetting(InternalId.DeviceName, value)
        _DeviceName = value
      End If
    End Set
  End Property

  Public Property DataImported As Boolean
    Get
      LoadSettings()
      Return _DataImported
    End Get
    Set(value As Boolean)
      If Equals(_DataImported, value) = False Then
        UpdateSetting(InternalId.DataImported, value)
        _DataImported = value
      End If
    End Set
  End Property

  Public Property DataImportedDate As Date
    Get
      LoadSettings()
      Return _DataImportedDate
    End Get
    Set(value As Date)
      If Equals(_DataImportedDate, value) = False Then
        UpdateSetting(InternalId.DataImportedDate, value)
        _DataImportedDate = value
      End If
    End Set
  End Property

  Public Property DeactivateScanEmptyCont As Boolean
    Get
      Return _DeactivateScanEmptyCont
    End Get
    Set(value As Boolean)
      If Equals(_DeactivateScanEmptyCont, value) = False Then
        UpdateSetting(InternalId.DeactivateScanEmptyCont, value)
        _DeactivateScanEmptyCont = value
      End If
    End Set
  End Property

  Public Property AllowOverwritingData As Boolean
    Get
      Return _AllowOverwritingData
    End Get
    Set(value As Boolean)
      If Equals(_AllowOverwritingData, value) = False Then
        UpdateSetting(InternalId.AllowOverwritingData, value)
        _AllowOverwritingData = value
      End If
    End Set
  End Property

  Public Property NoReplaceTimelimitLow As Integer
    Get
      Return _NoReplaceTimelimitLow
    End Get
    Set(value As Integer)
      If Equals(_NoReplaceTimelimitLow, value) = False Then
        UpdateSetting(InternalId.NoReplaceTimelimitLow, value)
        _NoReplaceTimelimitLow = value
      End If
    End Set
  End Property

  Public Property NoReplaceTimelimitHigh As Integer
    Get
      Return _NoReplaceTimelimitHigh
    End Get
    Set(value As Integer)
      If Equals(_NoReplaceTimelimitHigh, value) = False Then
        UpdateSetting(InternalId.NoReplaceTimelimitHigh, value)
        _NoReplaceTimelimitHigh = value
      End If
    End Set
  End Property

  Public Property ActivateLogFile As Boolean
    Get
      Return _ActivateLogFile
    End Get
    Set(value As Boolean)
      If Equals(_ActivateLogFile, value) = False Then
        UpdateSetting(InternalId.ActivateLogFile, value)
        _ActivateLogFile = value
      End If
    End Set
  End Property

  Public Property AllowDeleteScanId As Boolean
    Get
      Return _AllowDeleteScanId
    End Get
    Set(value As Boolean)
      If Equals(_AllowDeleteScanId, value) = False Then
        UpdateSetting(InternalId.AllowDeleteScanId, value)
        _AllowDeleteScanId = value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Makes LoadSettings a one-time operation per instance. ResetCollections does not clear it.
  ''' </summary>
  Private isSettingsLoaded As Boolean

  ''' <summary>
  ''' Does nothing when HasError or IsNewDB is set, or when it has already run. The flag is set
  ''' before the loop, so a later call never retries, even if a conversion below throws. The loop
  ''' visits every InternalId value and fetches its stored text. Values with no matching Case, such
  ''' as None (for which GetSettingValue returns Nothing), are read but discarded.
  ''' </summary>
  Private Sub LoadSettings()
    If Not Me.HasError AndAlso Not Me.IsNewDB AndAlso Not Me.isSettingsLoaded Then
      Dim value As String
      Me.isSettingsLoaded = True
      Dim internalIds = System.Enum.GetValues(GetType(InternalId))
      For Each Id As InternalId In internalIds
        value = GetSettingValue(Id)
        Select Case Id
          Case InternalId.DeactivateScanEmptyCont
            ' CBool accepts the "True"/"False" text that the Boolean UpdateSetting overload
            ' stores. It throws InvalidCastException on text it cannot convert.
            _DeactivateScanEmptyCont = CBool(value)
          Case InternalId.AllowOverwritingData
            _AllowOverwritingData = CBool(value)
          Case InternalId.NoReplaceTimelimitLow
            Dim tmpValue As Integer = 0
            ' Both branches of If yield tmpValue because Integer.TryParse already puts the parsed
            ' number there on success and 0 on failure. For example, "15" gives 15, while "abc" or
            ' Nothing gives 0.
            _NoReplaceTimelimitLow = If(Integer.TryParse(value, tmpValue), tmpValue, tmpValue)
          Case InternalId.NoReplaceTimelimitHigh
            Dim tmpValue As Integer = 0
            _NoReplaceTimelimitHigh = If(Integer.TryParse(value, tmpValue), tmpValue, tmpValue)
          Case InternalId.ActivateLogFile
            _ActivateLogFile = CBool(value)
          Case InternalId.AllowDeleteScanId
            _AllowDeleteScanId = CBool(value)

          Case InternalId.DataImported
            _DataImported = CBool(value)
          Case InternalId.DataImportedDate
            ' Parsed with the current culture, matching the culture-dependent Date.ToString used
            ' when the value was stored. A row written under a different culture may fail to
            ' convert here.
            _DataImportedDate = CDate(value)
          Case InternalId.DeviceName
            _DeviceName = value
          Case InternalId.CompanyNr
            Dim tmpValue As Integer = 0
            _CompanyNr = If(Integer.TryParse(value, tmpValue), tmpValue, tmpValue)
        End Select
      Next
    End If
  End Sub

  ''' <summary>
  ''' Resolves one setting to its stored text. None yields Nothing. Without a Database connection,
  ''' the default from SettingsHelper is returned as text and nothing is written. Otherwise the
  ''' cached Settings collection is searched. If the row is missing, the default is written and
  ''' committed first, so a fresh table gains one row per InternalId during the first LoadSettings.
  ''' </summary>
  Private Function GetSettingValue(internalId As InternalId) As String
    If internalId = InternalId.None Then
      Return Nothing
    End If
    If Database Is Nothing Then
      Return SettingsHelper.GetDefaultValue(internalId).ToString()
    Else
      Dim setting = SettingsHelper.GetSetting(Me.Settings, internalId)
      If setting Is Nothing Then
        setting = Me.UpdateSetting(internalId, SettingsHelper.GetDefaultValue(internalId))
      End If
      Return setting.Value
    End If
  End Function

  ''' <summary>
  ''' Dispatches an untyped value to the typed overload matching its runtime type, so String,
  ''' Boolean, Integer and Date each get their own storage path. Any other type reaches the String
  ''' overload through TryCast, which makes it Nothing.
  ''' </summary>
  Private Function UpdateSetting(internalId As InternalId, value As Object) As Setting
    If TypeOf value Is String Then
      Return Me.UpdateSetting(internalId, TryCast(value, String))
    ElseIf TypeOf value Is Boolean Then
      Return Me.UpdateSetting(internalId, CBool(value))
    ElseIf TypeOf value Is Integer Then
      Return Me.UpdateSetting(internalId, CInt(value))
    ElseIf TypeOf value Is Date Then
      Return Me.UpdateSetting(internalId, CDate(value))
    Else
      Return Me.UpdateSetting(internalId, TryCast(value, String))
    End If
  End Function

  ''' <summary>
  ''' Finds the existing setting in the cached Settings collection or creates one through
  ''' SettingsHelper. For an existing row it overwrites the value and refreshes Notes with the
  ''' description. It then inserts or replaces the row and commits right away, so each changed
  ''' property costs one commit.
  ''' </summary>
  Private Function UpdateSetting(internalId As InternalId, value As String) As Setting
    Dim setting = SettingsHelper.GetSetting(Me.Settings, internalId)
    If setting Is Nothing Then
      setting = SettingsHelper.AddNewSetting(Me.Settings, internalId, value)
    Else
      setting.Value = value
      setting.Notes = SettingsHelper.GetDescription(internalId)
    End If
    Me.InsertOrReplace(setting)
    Me.Commit()
    Return setting
  End Function
  ''' <summary>
  ''' Same flow as the String overload. The value is stored as Boolean.ToString, which gives "True"
  ''' or "False", the text LoadSettings reads back with CBool.
  ''' </summary>
  Private Function UpdateSetting(internalId As InternalId, value As Boolean) As Setting
    Dim setting = SettingsHelper.GetSetting(Me.Settings, internalId)
    If setting Is Nothing Then
      setting = SettingsHelper.AddNewSetting(Me.Settings, internalId, value)
    Else
      setting.Value = value.ToString()
      setting.Notes = SettingsHelper.GetDescription(internalId)
    End If
    Me.InsertOrReplace(setting)
    Me.Commit()
    Return setting
  End Function
  ''' <summary>
  ''' Same flow as the String overload. The number is stored as its ToString text, for example 30
  ''' becomes "30", which Integer.TryParse reads back in LoadSettings.
  ''' </summary>
  Private Function UpdateSetting(internalId As InternalId, value As Integer) As Setting
    Dim setting = SettingsHelper.GetSetting(Me.Settings, internalId)
    If setting Is Nothing Then
      setting = SettingsHelper.AddNewSetting(Me.Settings, internalId, value)
    Else
      setting.Value = value.ToString()
      setting.Notes = SettingsHelper.GetDescription(internalId)
    End If
    Me.InsertOrReplace(setting)
    Me.Commit()
    Return setting
  End Function
  ''' <summary>
  ''' Same flow as the String overload. Date.ToString uses the current culture, so the stored text
  ''' round-trips through CDate only under a compatible culture.
  ''' </summary>
  Private Function UpdateSetting(internalId As InternalId, value As Date) As Setting
    Dim setting = SettingsHelper.GetSetting(Me.Settings, internalId)
    If setting Is Nothing Then
      setting = SettingsHelper.AddNewSetting(Me.Settings, internalId, value)
    Else
      setting.Value = value.ToString()
      setting.Notes = SettingsHelper.GetDescription(internalId)
    End If
    Me.InsertOrReplace(setting)
    Me.Commit()
    Return setting
  End Function

  ''' <summary>
  ''' Settings are loaded before the base implementation runs, so the setting fields are already
  ''' filled when the base connect handling continues.
  ''' </summary>
  Protected Overrides Sub OnDBConnected()
    LoadSettings()
    MyBase.OnDBConnected()
  End Sub

#End Region

#Region " Tours "

  ''' <summary>
  ''' An empty Guid short-circuits to Nothing without touching the database. Otherwise the match
  ''' comes from the cached Tours snapshot rather than a query, so a tour inserted after that
  ''' snapshot was taken is not found until ResetCollections runs.
  ''' </summary>
  Friend Function GetTour(tourKey As Guid) As Tour
    If Guid.Empty = tourKey Then
      Return Nothing
    Else
      Return Me.Tours.Where(Function(itm) itm.Key = tourKey).FirstOrDefault
    End If
  End Function

  ''' <summary>
  ''' The Guid is bound as its ToString text (hyphenated "D" format), so only rows whose Key column
  ''' holds that same text form match. FirstOrDefault returns Nothing when no row matches. The other
  ''' Get functions below bind their keys the same way.
  ''' </summary>
  Public Function GetObjectType(key As Guid) As ObjectType
    If Guid.Empty = key Then
      Return Nothing
    Else
      Return Database.Query(Of ObjectType)("SELECT * FROM tblmObjectTypes WHERE Key = ?", key.ToString()).FirstOrDefault()
    End If
  End Function

  Public Function GetTourAdr(key As Guid) As ToursAdr
    If Guid.Empty = key Then
      Return Nothing
    Else
      Return Database.Query(Of ToursAdr)("SELECT * FROM tblmTourToAdr WHERE Key = ?", key.ToString()).FirstOrDefault()
    End If
  End Function

  Public Function GetContToAdrTour(key As Guid) As ContToAdrTour
    If Guid.Empty = key Then
      Return Nothing
    Else
      Return Database.Query(Of ContToAdrTour)("SELECT * FROM tblmContToAdrTour WHERE Key = ?", key.ToString()).FirstOrDefault()
    End If
  End Function

  Public Function GetAddress(adrKey As Guid) As Address
    If Guid.Empty = adrKey Then
      Return Nothing
    Else
      Return Database.Query(Of Address)("SELECT * FROM tblmAddresses WHERE Key = ?", adrKey.ToString()).FirstOrDefault()
    End If
  End Function

  ''' <summary>
  ''' Returns only active tour-address rows of the given tour, ordered by SortOrder. An empty Guid
  ''' yields Nothing, while a valid key with no rows yields an empty collection, so callers must
  ''' handle both. The result is a fresh collection, unrelated to the ToursAdrs cache.
  ''' </summary>
  Friend Function GetToursAdrs(tourKey As Guid) As ObservableCollection(Of ToursAdr)
    If Guid.Empty = tourKey Then
      Return Nothing
    Else
      Return New ObservableCollection(Of ToursAdr)(Database.Query(Of ToursAdr)("SELECT * FROM tblmTourToAdr WHERE (TourKey = ?) AND (IsActive = 1) ORDER BY SortOrder", tourKey.ToString()))
    End If
  End Function

  ''' <summary>
  ''' Unlike GetToursAdrs, this applies no IsActive filter and no ordering, so rows come back in
  ''' whatever order SQLite returns them. An empty Guid yields Nothing rather than an empty
  ''' collection.
  ''' </summary>
  Friend Function GetContToAdrTours(tourAdrKey As Guid) As ObservableCollection(Of ContToAdrTour)
    If Guid.Empty = tourAdrKey Then
      Return Nothing
    Else
      Return New ObservableCollection(Of ContToAdrTour)(Database.Query(Of ContToAdrTour)("SELECT * FROM tblmContToAdrTour WHERE (TourAdrKey = ?)", tourAdrKey.ToString()))
    End If
  End Function

  ''' <summary>
  ''' The tour key is compared with the Key column of tblmTourInfo, so a tour's info row is the one
  ''' whose own Key equals that tour's key.
  ''' </summary>
  Friend Function GetTourInfo(tourKey As Guid) As TourInfo
    If Guid.Empty = tourKey Then
      Return Nothing
    Else
      Return Database.Query(Of TourInfo)("SELECT * FROM tblmTourInfo WHERE Key = ?", tourKey.ToString()).FirstOrDefault()
    End If
  End Function

#End Region

End Class
