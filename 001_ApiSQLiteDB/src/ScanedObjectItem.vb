' Maps one row of the SQLite table tblmScanedObjectItems to an object that reports each real
' change of its columns through PropertyChanged. Most columns are plain keys, codes, times and
' texts. Tour, ObjectType, ToursAdr and ContToAdrTour turn four of those keys into related records
' by querying the SQLiteDB of a manager created with the item, and they keep the first non-Nothing
' result. The class listens to its own PropertyChanged event, so changing one of those four keys
' drops the cached record and also announces the dependent property as changed. ProcessIdName and
' ActionName turn the integer codes into German display text, which ToString joins with ScanId and
' the object type.
Imports System.ComponentModel
Imports System.Text
Imports SQLite

''' <summary>
''' Liste mit Objekjtcodes die in den Würfel Gescannt wurden.
''' </summary>
<Table("tblmScanedObjectItems")>
Public Class ScanedObjectItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Every column below follows one pattern: a private backing field, plus a property whose
    ''' setter writes the field and raises PropertyChanged with the property's own name, but only
    ''' when the new value differs, so assigning an unchanged value is silent.
    ''' </summary>
    Private _key As Guid
    <Column("Key"), PrimaryKey>
    Public Property Key As Guid
        Get
            Return Me._key
        End Get
        Set(ByVal value As Guid)
            ' Object.Equals boxes both Guids and compares them by value, not by reference, so
            ' assigning an equal key again counts as no change.
            If Not System.Object.Equals(Me._key, value) Then
                Me._key = value
                Me.OnPropertyChanged("Key")
            End If
        End Set
    End Property

    Private _tourKey As Guid
    <Column("TourKey")>
    Public Property TourKey As Guid
        Get
            Return Me._tourKey
        End Get
        Set(ByVal value As Guid)
            ' Assigning the same TourKey again raises nothing, so the cached Tour survives it;
            ' only a different key reaches the self-handler that clears the cache.
            If Not System.Object.Equals(Me._tourKey, value) Then
                Me._tourKey = value
                Me.OnPropertyChanged("TourKey")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds a ScanProcess code as a plain Integer; ProcessIdName and the NotFound branch of
    ''' ActionName compare it against ScanProcess members.
    ''' </summary>
    Private _processId As Integer
    <Column("ProcessId")>
    Public Property ProcessId As Integer
        Get
            Return Me._processId
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._processId, value) Then
                Me._processId = value
                Me.OnPropertyChanged("ProcessId")
            End If
        End Set
    End Property

    Private _scanId As String
    <Column("ScanId")>
    Public Property ScanId As String
        Get
            Return Me._scanId
        End Get
        Set(ByVal value As String)
            ' For strings Object.Equals compares text, so Nothing to Nothing is no change, while
            ' Nothing to an empty string or the reverse counts as a change and raises the event.
            If Not System.Object.Equals(Me._scanId, value) Then
                Me._scanId = value
                Me.OnPropertyChanged("ScanId")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Holds a ScanAction code as a plain Integer; ActionName maps the known codes to text and
    ''' yields an empty string for any other value.
    ''' </summary>
    Private _action As Integer
    <Column("Action")>
    Public Property Action As Integer
        Get
            Return Me._action
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._action, value) Then
                Me._action = value
                Me.OnPropertyChanged("Action")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date columns compare by value through Object.Equals, so assigning the same timestamp again
    ''' raises nothing.
    ''' </summary>
    Private _firstScanTime As Date
    <Column("FirstScanTime")>
    Public Property FirstScanTime As Date
        Get
            Return Me._firstScanTime
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._firstScanTime, value) Then
                Me._firstScanTime = value
                Me.OnPropertyChanged("FirstScanTime")
            End If
        End Set
    End Property

    Private _secondScanTime As Date
    <Column("SecondScanTime")>
    Public Property SecondScanTime As Date
        Get
            Return Me._secondScanTime
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._secondScanTime, value) Then
                Me._secondScanTime = value
                Me.OnPropertyChanged("SecondScanTime")
            End If
        End Set
    End Property

    Private _objectTypeKey As Guid
    <Column("ObjectTypeKey")>
    Public Property ObjectTypeKey As Guid
        Get
            Return Me._objectTypeKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._objectTypeKey, value) Then
                Me._objectTypeKey = value
                Me.OnPropertyChanged("ObjectTypeKey")
            End If
        End Set
    End Property

    Private _tourToAdrKey As Guid
    <Column("TourToAdrKey")>
    Public Property TourToAdrKey As Guid
        Get
            Return Me._tourToAdrKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._tourToAdrKey, value) Then
                Me._tourToAdrKey = value
                Me.OnPropertyChanged("TourToAdrKey")
            End If
        End Set
    End Property

    Private _contToAdrTourKey As Guid
    <Column("ContToAdrTourKey")>
    Public Property ContToAdrTourKey As Guid
        Get
            Return Me._contToAdrTourKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._contToAdrTourKey, value) Then
                Me._contToAdrTourKey = value
                Me.OnPropertyChanged("ContToAdrTourKey")
            End If
        End Set
    End Property

    Private _oldScanId As String
    <Column("OldScanId")>
    Public Property OldScanId As String
        Get
            Return Me._oldScanId
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._oldScanId, value) Then
                Me._oldScanId = value
                Me.OnPropertyChanged("OldScanId")
            End If
        End Set
    End Property

    Private _cleanOnDemand As Boolean
    <Column("CleanOnDemand")>
    Public Property CleanOnDemand As Boolean
        Get
            Return Me._cleanOnDemand
        End Get
        Set(ByVal value As Boolean)
            If Not System.Object.Equals(Me._cleanOnDemand, value) Then
                Me._cleanOnDemand = value
                Me.OnPropertyChanged("CleanOnDemand")
            End If
        End Set
    End Property

    Private _cleanNextTime As Boolean
    <Column("CleanNextTime")>
    Public Property CleanNextTime As Boolean
        Get
            Return Me._cleanNextTime
        End Get
        Set(ByVal value As Boolean)
            If Not System.Object.Equals(Me._cleanNextTime, value) Then
                Me._cleanNextTime = value
                Me.OnPropertyChanged("CleanNextTime")
            End If
        End Set
    End Property

    Private _deputyDate As Date
    <Column("DeputyDate")>
    Public Property DeputyDate As Date
        Get
            Return Me._deputyDate
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._deputyDate, value) Then
                Me._deputyDate = value
                Me.OnPropertyChanged("DeputyDate")
            End If
        End Set
    End Property

    Private _lastEmptying As Date
    <Column("LastEmptying")>
    Public Property LastEmptying As Date
        Get
            Return Me._lastEmptying
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._lastEmptying, value) Then
                Me._lastEmptying = value
                Me.OnPropertyChanged("LastEmptying")
            End If
        End Set
    End Property

    Private _cleanedOnly As Boolean
    <Column("CleanedOnly")>
    Public Property CleanedOnly As Boolean
        Get
            Return Me._cleanedOnly
        End Get
        Set(ByVal value As Boolean)
            If Not System.Object.Equals(Me._cleanedOnly, value) Then
                Me._cleanedOnly = value
                Me.OnPropertyChanged("CleanedOnly")
            End If
        End Set
    End Property

    Private _cleanedKey As Guid
    <Column("CleanedKey")>
    Public Property CleanedKey As Guid
        Get
            Return Me._cleanedKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._cleanedKey, value) Then
                Me._cleanedKey = value
                Me.OnPropertyChanged("CleanedKey")
            End If
        End Set
    End Property

    Private _carKey As Guid
    <Column("CarKey")>
    Public Property CarKey As Guid
        Get
            Return Me._carKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._carKey, value) Then
                Me._carKey = value
                Me.OnPropertyChanged("CarKey")
            End If
        End Set
    End Property

    Private _driverKey As Guid
    <Column("DriverKey")>
    Public Property DriverKey As Guid
        Get
            Return Me._driverKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._driverKey, value) Then
                Me._driverKey = value
                Me.OnPropertyChanged("DriverKey")
            End If
        End Set
    End Property

    Private _creator As String
    <Column("Creator")>
    Public Property Creator As String
        Get
            Return Me._creator
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._creator, value) Then
                Me._creator = value
                Me.OnPropertyChanged("Creator")
            End If
        End Set
    End Property

    Private _protocolKey As Guid
    <Column("ProtocolKey")>
    Public Property ProtocolKey As Guid
        Get
            Return Me._protocolKey
        End Get
        Set(ByVal value As Guid)
            If Not System.Object.Equals(Me._protocolKey, value) Then
                Me._protocolKey = value
                Me.OnPropertyChanged("ProtocolKey")
            End If
        End Set
    End Property

    Private _tourSort As Integer
    <Column("TourSort")>
    Public Property TourSort As Integer
        Get
            Return Me._tourSort
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._tourSort, value) Then
                Me._tourSort = value
                Me.OnPropertyChanged("TourSort")
            End If
        End Set
    End Property

    Private _manualNotes As String
    <Column("ManualNotes")>
    Public Property ManualNotes As String
        Get
            Return Me._manualNotes
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._manualNotes, value) Then
                Me._manualNotes = value
                Me.OnPropertyChanged("ManualNotes")
            End If
        End Set
    End Property

    Private _dateEditedMobile As Date
    <Column("DateEditedMobile")>
    Public Property DateEditedMobile As Date
        Get
            Return Me._dateEditedMobile
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._dateEditedMobile, value) Then
                Me._dateEditedMobile = value
                Me.OnPropertyChanged("DateEditedMobile")
            End If
        End Set
    End Property

    Private _userEditedMobile As String
    <Column("UserEditedMobile")>
    Public Property UserEditedMobile As String
        Get
            Return Me._userEditedMobile
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._userEditedMobile, value) Then
                Me._userEditedMobile = value
                Me.OnPropertyChanged("UserEditedMobile")
            End If
        End Set
    End Property

    Private _companyNr As Integer
    <Column("CompanyNr")>
    Public Property CompanyNr As Integer
        Get
            Return Me._companyNr
        End Get
        Set(ByVal value As Integer)
            If Not System.Object.Equals(Me._companyNr, value) Then
                Me._companyNr = value
                Me.OnPropertyChanged("CompanyNr")
            End If
        End Set
    End Property

    Private _dateEdited As Date
    <Column("DateEdited")>
    Public Property DateEdited As Date
        Get
            Return Me._dateEdited
        End Get
        Set(ByVal value As Date)
            If Not System.Object.Equals(Me._dateEdited, value) Then
                Me._dateEdited = value
                Me.OnPropertyChanged("DateEdited")
            End If
        End Set
    End Property

    Private _userEdited As String
    <Column("UserEdited")>
    Public Property UserEdited As String
        Get
            Return Me._userEdited
        End Get
        Set(ByVal value As String)
            If Not System.Object.Equals(Me._userEdited, value) Then
                Me._userEdited = value
                Me.OnPropertyChanged("UserEdited")
            End If
        End Set
    End Property

    ' Public event.

    Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged


    ''' <summary>
    ''' Single place that raises PropertyChanged; because the class handles its own event, each call
    ''' here also runs ScanedObjectItem_PropertyChanged. It is Overridable so a derived class can
    ''' hook every notification.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' The field initializer runs each time an item is constructed; all four lazy lookup properties
    ''' below query through this manager's SQLiteDB.
    ''' </summary>
    Private ReadOnly _SqLiteDbManager As SqLiteDbManager = Api.SQLiteDB.SqLiteDbManager.CreateInstance

    Public ReadOnly Property SqLiteDbManager As SqLiteDbManager
        Get
            Return Me._SqLiteDbManager
        End Get
    End Property

    ''' <summary>
    ''' Cache for the Tour lookup; Nothing means it is not loaded yet or was cleared after TourKey
    ''' changed.
    ''' </summary>
    Private _Tour As Tour

    Public ReadOnly Property Tour As Tour
        Get
            ' The query runs only while the cache is Nothing, so if GetTour returns Nothing for
            ' the current key, every read of Tour queries again instead of remembering the miss.
            If Me._Tour Is Nothing Then
                Me._Tour = Me.SqLiteDbManager.SQLiteDB.GetTour(Me.TourKey)
            End If
            Return Me._Tour
        End Get
    End Property

    Private _ObjectType As ObjectType

    ''' <summary>
    ''' Same lazy pattern as Tour, keyed by ObjectTypeKey; ToString reads this property, so printing
    ''' an item can trigger a database query.
    ''' </summary>
    Public ReadOnly Property ObjectType As ObjectType
        Get
            If Me._ObjectType Is Nothing Then
                Me._ObjectType = Me.SqLiteDbManager.SQLiteDB.GetObjectType(Me.ObjectTypeKey)
            End If
            Return Me._ObjectType
        End Get
    End Property
    Private _ToursAdr As ToursAdr

    ''' <summary>
    ''' Same lazy pattern, keyed by TourToAdrKey through GetTourAdr; the self-handler clears it when
    ''' that key changes.
    ''' </summary>
    Public ReadOnly Property ToursAdr As ToursAdr
        Get
            If Me._ToursAdr Is Nothing Then
                Me._ToursAdr = Me.SqLiteDbManager.SQLiteDB.GetTourAdr(Me.TourToAdrKey)
            End If
            Return Me._ToursAdr
        End Get
    End Property
    Private _ContToAdrTour As ContToAdrTour

    ''' <summary>
    ''' Same lazy pattern, keyed by ContToAdrTourKey through GetContToAdrTour; the self-handler
    ''' clears it when that key changes.
    ''' </summary>
    Public ReadOnly Property ContToAdrTour As ContToAdrTour
        Get
            If Me._ContToAdrTour Is Nothing Then
                Me._ContToAdrTour = SqLiteDbManager.SQLiteDB.GetContToAdrTour(Me.ContToAdrTourKey)
            End If
            Return Me._ContToAdrTour
        End Get
    End Property

    ''' <summary>
    ''' Maps ProcessId to a German label by comparing it with the listed ScanProcess members; any
    ''' code that matches none of them yields an empty string.
    ''' </summary>
    Public ReadOnly Property ProcessIdName As String
        Get
            Select Case Me.ProcessId
                Case ScanProcess.LoadEmpty
                    Return "Leere Einladen"
                Case ScanProcess.UnloadEmpty
                    Return "Leere Ausladen"
                Case ScanProcess.LoadFull
                    Return "Volle Einladen"
                Case ScanProcess.Location
                    Return "Standort Scan"
                Case ScanProcess.UnloadFull
                    Return "Volle Ausladen"
                Case ScanProcess.CleaningOnly
                    Return "Nur Reinigen"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Maps Action to a German label; the result depends on ProcessId only for the NotFound code.
    ''' </summary>
    Public ReadOnly Property ActionName As String
        Get
            Select Case Me.Action
                Case ScanAction.Replaced
                    Return "Ersetzt"
                Case ScanAction.Removed
                    Return "Entfernt"
                Case ScanAction.Added
                    Return "Hinzugefügt"
                Case ScanAction.NotFound
                    ' NotFound gets a label only for the LoadFull and CleaningOnly processes; for
                    ' example, Action NotFound with ProcessId Location leaves the Select without
                    ' returning and falls through to the empty string below, which ToString then
                    ' omits.
                    If Me.ProcessId = ScanProcess.LoadFull OrElse Me.ProcessId = ScanProcess.CleaningOnly Then
                        Return "Nicht gefunden"
                    End If
                Case ScanAction.Cleaned
                    Return "Gereinigt"
                Case ScanAction.EmptiedOut
                    Return "Geleert"
                Case Else
                    Return ""
            End Select
            ' Reached only through the NotFound case when its process condition fails; every other
            ' branch returns inside the Select.
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Runs for each PropertyChanged raised by this item. For the four key columns it clears the
    ''' matching cache before it announces the dependent property, so a listener that reacts to
    ''' Tour, ObjectType, ToursAdr or ContToAdrTour reads a value reloaded from the new key.
    ''' </summary>
    Private Sub ScanedObjectItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles Me.PropertyChanged
        Select Case e.PropertyName
            Case "TourKey"
                Me._Tour = Nothing
                ' Raising "Tour" re-enters this handler with a name that matches no key case, so
                ' Case Else returns and the recursion stops after one level; the other three
                ' branches end the same way.
                Me.OnPropertyChanged("Tour")
            Case "ObjectTypeKey"
                Me._ObjectType = Nothing
                Me.OnPropertyChanged("ObjectType")
            Case "TourToAdrKey"
                Me._ToursAdr = Nothing
                Me.OnPropertyChanged("ToursAdr")
            Case "ContToAdrTourKey"
                Me._ContToAdrTour = Nothing
                Me.OnPropertyChanged("ContToAdrTour")
            Case Else
                Return
        End Select

    End Sub

    ''' <summary>
    ''' Joins ScanId, then " - " and the object type text if one was found, then " - " and the
    ''' action label if it is not blank. For example, ScanId "A1" with a found type and Action
    ''' Replaced gives "A1 - &lt;type text&gt; - Ersetzt", while no type and an unlabelled action
    ''' give just "A1".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        sb.Append(Me.ScanId)
        If Me.ObjectType IsNot Nothing Then
            sb.Append(" - ")
            sb.Append(Me.ObjectType.ToString)
        End If
        If Not String.IsNullOrWhiteSpace(Me.ActionName) Then
            sb.Append(" - ")
            sb.Append(Me.ActionName)
        End If
        Return sb.ToString
    End Function
End Class
