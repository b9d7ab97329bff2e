' Manages the user-management data on top of a data set: it sets the database connection, creates
' one cached collection object per table on first use, and writes sign-on and sign-off proof rows.
' SetConnection masks passwords in the trace, then connects with shared migration options built
' from the embedded schema resource. The database profile, name and server are read back out of
' the connection string. Each proof entry stores them with the machine name, device id, Windows
' login and local addresses. The caller fills four observable lists (modules, companies,
' employees, licensed modules), and this class only ever appends to them. Instance gives one
' shared manager, created the first time it is read.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Collections.ObjectModel
Imports Ixtelix.Core
Imports Ixtelix.LicReader
Imports Ixtelix.Data
Imports Ixtelix.Data.Core
Imports System.Runtime.InteropServices


<DisplayName("UserMngmtManager"), Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Class UserMngmtManager
    Inherits BaseManager(Of UserMngmtDataSet)

    Implements IUserMngmtManager


    ''' <summary>
    ''' Default log folder under the machine-wide application data folder. The setter replaces it
    ''' only with a different path that is not blank.
    ''' </summary>
    Private _userMngmtLogDir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix", "Tools", "UserManagement")

    Private _IsStandAlone As Boolean
    Private _productType As AppType
    Private _loggedUser As UMUser

    Private _licenseAppCode As Integer

    ''' <summary>
    ''' Backing field of Instance; it stays Nothing until Instance is first read.
    ''' </summary>
    Private Shared _isntance As UserMngmtManager

    ''' <summary>
    ''' Read once when the manager is constructed, so a later change to the machine name is not seen
    ''' here.
    ''' </summary>
    Private _DeviceName As String = Environment.MachineName
    Public ReadOnly Property DeviceName As String
        Get
            Return _DeviceName
        End Get
    End Property

    ''' <summary>
    ''' Read from the registry through the helper once, during construction. Every proof entry
    ''' stores this value as DeviceID.
    ''' </summary>
    Private _DeviceId As String = RegistryAccessHelper.GetDeviceIdFromRegistry
    Public ReadOnly Property DeviceId As String
        Get
            Return _DeviceId
        End Get
    End Property


    ''' <summary>
    ''' Bindable list for the UI. FillSysModuleCollection appends to it, and nothing in this class
    ''' clears it.
    ''' </summary>
    Private _SysModulesCollection As New ObservableCollection(Of IUMRow)
    Public ReadOnly Property SysModulesCollection As ObservableCollection(Of IUMRow)
        Get
            Return _SysModulesCollection
        End Get
    End Property

    ''' <summary>
    ''' Filled only through FillCompaniesCollection, which appends.
    ''' </summary>
    Private _CompaniesCollection As New ObservableCollection(Of IUMRow)
    Public ReadOnly Property CompaniesCollection As ObservableCollection(Of IUMRow)
        Get
            Return _CompaniesCollection
        End Get
    End Property

    ''' <summary>
    ''' Filled only through FillEmployeesCollection, which appends.
    ''' </summary>
    Private _EmployeesCollection As New ObservableCollection(Of IUMRow)
    Public ReadOnly Property EmployeesCollection As ObservableCollection(Of IUMRow)
        Get
            Return _EmployeesCollection
        End Get
    End Property


    ''' <summary>
    ''' Licensed modules supplied by the caller through FillValidModules.
    ''' </summary>
    Private _ValidModules As New ObservableCollection(Of Ixtelix.LicReader.LicensedModule)
    Public ReadOnly Property ValidModules As ObservableCollection(Of Ixtelix.LicReader.LicensedModule)
        Get
            Return _ValidModules
        End Get

    End Property


    ''' <summary>
    ''' Lazy match from the first "ID=" up to the next semicolon, so "Data Source=srv1;Initial
    ''' Catalog=UM;User ID=sa;Password=x" gives "sa". Nothing is returned when no semicolon follows
    ''' the value, or when the key's case differs, because the match is case-sensitive.
    ''' </summary>
    Public ReadOnly Property DBProfile As String
        Get
            Dim regeX As New Regex("ID=(.*?);")
            Dim matchRes As Match = regeX.Match(Me.ConnectionString)

            If Not matchRes.Success Then Return Nothing

            Return matchRes.Groups(1).Value

        End Get
    End Property

    Public ReadOnly Property DBName As String
        Get
            ' Same lazy pattern after "Catalog=": the example string gives "UM". A final entry
            ' with no trailing semicolon gives Nothing.
            Dim regeX As New Regex("Catalog=(.*?);")
            Dim matchRes As Match = regeX.Match(Me.ConnectionString)

            If Not matchRes.Success Then Return Nothing

            Return matchRes.Groups(1).Value

        End Get
    End Property

    Public ReadOnly Property DBServerName As String
        Get
            ' Takes the text after "Data Source=" up to the next semicolon; the example string
            ' gives "srv1".
            Dim regeX As New Regex("Data Source=(.*?);")
            Dim matchRes As Match = regeX.Match(Me.ConnectionString)

            If Not matchRes.Success Then Return Nothing

            Return matchRes.Groups(1).Value

        End Get
    End Property

    Public ReadOnly Property DBPassword As String
        Get
            ' This pattern needs no trailing semicolon. It takes characters up to a semicolon or
            ' the end of the string, so "...;Password=x" gives "x" and "Password=;" gives an empty
            ' string.
            Dim regeX As New Regex("Password=([^;]*)")
            Dim matchRes As Match = regeX.Match(Me.ConnectionString)

            If Not matchRes.Success Then Return Nothing

            Return matchRes.Groups(1).Value

        End Get
    End Property

    Public Property IsStandAlone As Boolean
        Get
            Return _IsStandAlone
        End Get
        Set(value As Boolean)
            ' PropertyChanged is raised only when the value really changes.
            If Not _IsStandAlone = value Then
                _IsStandAlone = value
                Me.OnPropertyChanged("IsStandAlone")
            End If
        End Set
    End Property

    Public Property ProductType As AppType
        Get
            Return _productType
        End Get
        Set(value As AppType)
            ' Object.Equals compares the boxed enum values. PropertyChanging fires before the
            ' field is assigned, and PropertyChanged fires after.
            If Not Object.Equals(_productType, value) Then
                Me.OnPropertyChanging("ProductType")
                _productType = value
                Me.OnPropertyChanged("ProductType")
            End If

        End Set
    End Property

    Public Property LoggedUser As UMUser
        Get
            Return _loggedUser
        End Get
        Set(value As UMUser)
            ' Object.Equals treats two Nothing values as equal and otherwise defers to the Equals
            ' of UMUser, so setting the same user again raises no event.
            If Not Object.Equals(_loggedUser, value) Then
                _loggedUser = value
                Me.OnPropertyChanged("LoggedUser")
            End If

        End Set
    End Property

    Public Property UserMngmtLogDir As String
        Get
            Return _userMngmtLogDir
        End Get
        Set(value As String)
            ' A Nothing, empty or whitespace path is ignored, so this setter can never clear the
            ' folder.
            If Not Object.Equals(_userMngmtLogDir, value) AndAlso Not String.IsNullOrWhiteSpace(value) Then
                _userMngmtLogDir = value
                Me.OnPropertyChanged("UserMngmtLogDir")
            End If
        End Set
    End Property

    Public Property LicenseAppCode As Integer
        Get
            Return _licenseAppCode
        End Get
        Set(value As Integer)
            ' CreateLCProofEntry does not read this value; it takes the module number as its own
            ' parameter.
            If Not _licenseAppCode = value Then
                _licenseAppCode = value
                Me.OnPropertyChanged("LicenseAppCode")
            End If
        End Set
    End Property

    Public Sub New()
        ' Hands the data set from UserMngmtDataSet.GetInstance to the base manager.
        MyBase.New(UserMngmtDataSet.GetInstance())

    End Sub

    Protected Overrides Sub Init()
        ' The schema from the embedded resource is loaded before base initialisation, so the data
        ' set already holds it when MyBase.Init runs.
        MyBase.DS.LoadDbdfFromResx(DbdfResources.UserMngmtDBShema)
        MyBase.Init()
    End Sub

    ''' <summary>
    ''' Shared by all managers; GetDBMigOptions builds it on its first call and reuses it after
    ''' that.
    ''' </summary>
    Private Shared _dbMigOptions As DBMigrationOptions

    Public Shared Function GetDBMigOptions() As DBMigrationOptions

        If _dbMigOptions Is Nothing Then
            ' Uses the same embedded schema that Init loads, with Silent set to True.
            _dbMigOptions = New DBMigrationOptions With {.DBShemaFileData = DbdfResources.UserMngmtDBShema, .Silent = True}
        End If
        Return _dbMigOptions

    End Function

    ''' <summary>
    ''' Always passes the shared migration options to the base call. A Nothing connString throws at
    ''' the trace line, before any connection attempt is made.
    ''' </summary>
    Public Overloads Function SetConnection(provider As ProviderName, connString As String) As Boolean
        Trace.WriteLine("Start SetConnection")
        Trace.WriteLine("provider: " & provider.ToString)
        ' Case-insensitive masking: "User ID=sa;pwd=abc" is written to the trace as "User
        ' ID=sa;pwd=***".
        Trace.WriteLine("connString: " & Regex.Replace(connString.ToString(), "(Password|Pwd)=[^;]*", "$1=***", RegexOptions.IgnoreCase))

        Return MyBase.SetConnection(provider, connString, GetDBMigOptions())
    End Function

    ''' <summary>
    ''' Creates one shared manager on the first read and returns it from then on. The constructor is
    ''' public, so separate instances can still be made.
    ''' </summary>
    Public Shared ReadOnly Property Instance As UserMngmtManager
        Get
            If _isntance Is Nothing Then
                _isntance = New UserMngmtManager()
            End If
            Return _isntance
        End Get
    End Property

    ''' <summary>
    ''' Appends each item in order. Existing entries stay, and an item already present is added
    ''' again. A Nothing argument throws ArgumentNullException, and an empty sequence changes
    ''' nothing.
    ''' </summary>
    Public Sub FillSysModuleCollection(ByVal collection As IEnumerable(Of IUMRow))
        If collection Is Nothing Then
            Throw New ArgumentNullException("collection")
        End If

        ' Count walks the whole sequence, then the loop walks it a second time. Each Add raises
        ' its own CollectionChanged event.
        If collection.Count <> 0 Then

            For Each item In collection
                SysModulesCollection.Add(item)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same append-only behaviour as FillSysModuleCollection, writing to CompaniesCollection.
    ''' </summary>
    Public Sub FillCompaniesCollection(ByVal collection As IEnumerable(Of IUMRow))
        If collection Is Nothing Then
            Throw New ArgumentNullException("collection")
        End If

        If collection.Count <> 0 Then

            For Each item In collection
                CompaniesCollection.Add(item)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Same append-only behaviour, writing to EmployeesCollection.
    ''' </summary>
    Public Sub FillEmployeesCollection(ByVal collection As IEnumerable(Of IUMRow))
        If collection Is Nothing Then
            Throw New ArgumentNullException("collection")
        End If

        If collection.Count <> 0 Then

            For Each item In collection
                EmployeesCollection.Add(item)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Takes a List rather than any sequence. Items go onto ValidModules with no clearing and no
    ''' removal of duplicates.
    ''' </summary>
    Public Sub FillValidModules(ByVal collection As List(Of LicensedModule))
        If collection Is Nothing Then
            Throw New ArgumentNullException("collection")
        End If

        If collection.Count <> 0 Then

            For Each item In collection
                ValidModules.Add(item)
            Next

        End If

    End Sub

    ''' <summary>
    ''' Adds one proof row to UMLCProofs and saves it at once. IsSignIn is stored as SignOnOff, the
    ''' time is local DateTime.Now, and licensedModuleNumber is stored as the row's LicenseAppCode.
    ''' </summary>
    Public Sub CreateLCProofEntry(ByVal entryType As EntryType, ByVal IsSignIn As Boolean, _
                        Optional appLogin As String = "", _
                        Optional licensedModuleNumber As Integer = 0, _
                        Optional checkingText As String = "")

        Dim WindowsLogin As String = System.Environment.UserName
        ' Each helper resolves the host name on its own. Each returns an empty string when the
        ' host has no address of its family.
        Dim IP4Adress As String = GetIpv4Address()
        Dim IP6Adress As String = GetIPv6Address()
        Dim SignOnOffTime As DateTime = DateTime.Now


        ' Reading UMLCProofs creates and caches that collection first if it does not exist yet.
        Dim LCProof As UMLCProof = Me.UMLCProofs.AddNew
        LCProof.DeviceName = Me.DeviceName
        LCProof.DeviceID = Me.DeviceId
        LCProof.WindowsLogin = WindowsLogin
        LCProof.APPLogin = appLogin
        LCProof.IP4Adress = IP4Adress
        LCProof.IP6Adress = IP6Adress
        LCProof.SignOnOff = IsSignIn
        LCProof.SignOnOffTime = SignOnOffTime
        LCProof.LicenseAppCode = licensedModuleNumber
        ' These three come from regex matches on ConnectionString, and each is Nothing when its
        ' key is missing or unmatched.
        LCProof.DBProfile = Me.DBProfile
        LCProof.DBName = Me.DBName
        LCProof.DBServerName = Me.DBServerName
        LCProof.EntryType = entryType
        LCProof.CheckingText = checkingText

        ' Called on every entry, so each call to this method triggers its own save.
        Me.UMLCProofs.Save(False)

    End Sub

    ''' <summary>
    ''' Returns the first IPv4 address of this host as text. Only the address selection is inside
    ''' the Try, so errors from GetHostName or GetHostEntry reach the caller.
    ''' </summary>
    Private Function GetIpv4Address() As String

        ' Der Code enthält die Anweisung Imports System.Net und System.Net.Sockets
        'hostName = the current host name of the computer
        Dim hostName As String = Dns.GetHostName()


        'now we get the IP address that myHost contains
        Dim myIPHost As IPHostEntry = Dns.GetHostEntry(hostName)

        Dim sAddressV4 As String = ""

        ' First throws InvalidOperationException when no address matches. The empty Catch then
        ' leaves the "" default in place.
        Try
            ' get the IP Address V4 (address family InterNetwork).
            ' The IP address V6 may come first in the AddressList.

            sAddressV4 = (From a As IPAddress In myIPHost.AddressList
                          Where a.AddressFamily = AddressFamily.InterNetwork).First.ToString
        Catch
        End Try

        Return sAddressV4

    End Function

    ''' <summary>
    ''' Mirror of GetIpv4Address for the InterNetworkV6 family: it returns the first such address,
    ''' or an empty string when there is none.
    ''' </summary>
    Private Function GetIPv6Address() As String

        'hostName = the current host name of the computer
        Dim hostName As String = Dns.GetHostName()

        ' get the IP Address V6 (address family InterNetworkV6).

        'now we get the IP address that myHost contains
        Dim myIPHost As IPHostEntry = Dns.GetHostEntry(hostName)

        Dim sAddressV6 As String = ""

        Try
            ' As in the IPv4 helper, an empty match makes First throw, and the Catch keeps "".
            sAddressV6 = (From a As IPAddress In myIPHost.AddressList
                          Where a.AddressFamily = AddressFamily.InterNetworkV6).First().ToString
        Catch
        End Try

        Return sAddressV6

    End Function

    ''' <summary>
    ''' Forwards to CommandHelper and adds nothing around the call.
    ''' </summary>
    Public Sub CreateDefaultGroupToCommands()
        CommandHelper.CreateDefaultGroupToCommands()
    End Sub

    ''' <summary>
    ''' Forwards to CommandHelper and adds nothing around the call.
    ''' </summary>
    Public Sub CreateDefaultWindowToGroups()
        CommandHelper.CreateDefaultWindowToGroups()
    End Sub

    ''' <summary>
    ''' The value lives on DS rather than in a field of this manager, so anything else using that
    ''' data set sees the same user.
    ''' </summary>
    Public Property CurrentUser As String Implements IUserMngmtManager.CurrentUser
        Get
            Return Me.DS.CurrentUser
        End Get
        Set(value As String)
            Me.DS.CurrentUser = value
        End Set
    End Property

    ''' <summary>
    ''' Created on the first read and cached by the base class under the key "UMCommands". Later
    ''' reads return that same object.
    ''' </summary>
    Public ReadOnly Property UMCommands As UMCommands Implements IUserMngmtManager.UMCommands
        Get
            If Me.GetCollection("UMCommands") Is Nothing Then Me.SetCollection("UMCommands", New UMCommands(Me))
            Return DirectCast(Me.GetCollection("UMCommands"), UMCommands)
        End Get
    End Property

    ''' <summary>
    ''' Cached under its own key, "UMCommandsNld", separate from UMCommands. Only the first call's
    ''' noLoadData reaches the constructor, and later calls get the cached collection whatever flag
    ''' they pass.
    ''' </summary>
    Default Public ReadOnly Property UMCommandsNld(ByVal noLoadData As Boolean) As UMCommands Implements IUserMngmtManager.UMCommandsNld
        Get
            If Me.GetCollection("UMCommandsNld") Is Nothing Then Me.SetCollection("UMCommandsNld", New UMCommands(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMCommandsNld"), UMCommands)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMCompaniesToUsers".
    ''' </summary>
    Public ReadOnly Property UMCompaniesToUsers As UMCompaniesToUsers Implements IUserMngmtManager.UMCompaniesToUsers
        Get
            If Me.GetCollection("UMCompaniesToUsers") Is Nothing Then Me.SetCollection("UMCompaniesToUsers", New UMCompaniesToUsers(Me))
            Return DirectCast(Me.GetCollection("UMCompaniesToUsers"), UMCompaniesToUsers)
        End Get
    End Property

    ''' <summary>
    ''' As with UMCommandsNld, the flag from the first call is the one that is kept.
    ''' </summary>
    Public ReadOnly Property UMCompaniesToUsersNld(ByVal noLoadData As Boolean) As UMCompaniesToUsers Implements IUserMngmtManager.UMCompaniesToUsersNld
        Get
            If Me.GetCollection("UMCompaniesToUsersNld") Is Nothing Then Me.SetCollection("UMCompaniesToUsersNld", New UMCompaniesToUsers(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMCompaniesToUsersNld"), UMCompaniesToUsers)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMGroups".
    ''' </summary>
    Public ReadOnly Property UMGroups As UMGroups Implements IUserMngmtManager.UMGroups
        Get
            If Me.GetCollection("UMGroups") Is Nothing Then Me.SetCollection("UMGroups", New UMGroups(Me))
            Return DirectCast(Me.GetCollection("UMGroups"), UMGroups)
        End Get
    End Property

    ''' <summary>
    ''' Separate cache entry from UMGroups; the flag from the first call is the one kept.
    ''' </summary>
    Public ReadOnly Property UMGroupsNld(ByVal noLoadData As Boolean) As UMGroups Implements IUserMngmtManager.UMGroupsNld
        Get
            If Me.GetCollection("UMGroupsNld") Is Nothing Then Me.SetCollection("UMGroupsNld", New UMGroups(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMGroupsNld"), UMGroups)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMGroupsToCommands".
    ''' </summary>
    Public ReadOnly Property UMGroupsToCommands As UMGroupsToCommands Implements IUserMngmtManager.UMGroupsToCommands
        Get
            If Me.GetCollection("UMGroupsToCommands") Is Nothing Then Me.SetCollection("UMGroupsToCommands", New UMGroupsToCommands(Me))
            Return DirectCast(Me.GetCollection("UMGroupsToCommands"), UMGroupsToCommands)
        End Get
    End Property

    Public ReadOnly Property UMGroupsToCommandsNld(ByVal noLoadData As Boolean) As UMGroupsToCommands Implements IUserMngmtManager.UMGroupsToCommandsNld
        Get
            If Me.GetCollection("UMGroupsToCommandsNld") Is Nothing Then Me.SetCollection("UMGroupsToCommandsNld", New UMGroupsToCommands(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMGroupsToCommandsNld"), UMGroupsToCommands)
        End Get
    End Property

    ''' <summary>
    ''' The collection that CreateLCProofEntry adds its rows to and saves.
    ''' </summary>
    Public ReadOnly Property UMLCProofs As UMLCProofs Implements IUserMngmtManager.UMLCProofs
        Get
            If Me.GetCollection("UMLCProofs") Is Nothing Then Me.SetCollection("UMLCProofs", New UMLCProofs(Me))
            Return DirectCast(Me.GetCollection("UMLCProofs"), UMLCProofs)
        End Get
    End Property

    ''' <summary>
    ''' Not the instance CreateLCProofEntry writes into, since that method uses the plain UMLCProofs
    ''' entry.
    ''' </summary>
    Public ReadOnly Property UMLCProofsNld(ByVal noLoadData As Boolean) As UMLCProofs Implements IUserMngmtManager.UMLCProofsNld
        Get
            If Me.GetCollection("UMLCProofsNld") Is Nothing Then Me.SetCollection("UMLCProofsNld", New UMLCProofs(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMLCProofsNld"), UMLCProofs)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMTabs".
    ''' </summary>
    Public ReadOnly Property UMTabs As UMTabs Implements IUserMngmtManager.UMTabs
        Get
            If Me.GetCollection("UMTabs") Is Nothing Then Me.SetCollection("UMTabs", New UMTabs(Me))
            Return DirectCast(Me.GetCollection("UMTabs"), UMTabs)
        End Get
    End Property

    Public ReadOnly Property UMTabsNld(ByVal noLoadData As Boolean) As UMTabs Implements IUserMngmtManager.UMTabsNld
        Get
            If Me.GetCollection("UMTabsNld") Is Nothing Then Me.SetCollection("UMTabsNld", New UMTabs(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMTabsNld"), UMTabs)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMUsers".
    ''' </summary>
    Public ReadOnly Property UMUsers As UMUsers Implements IUserMngmtManager.UMUsers
        Get
            If Me.GetCollection("UMUsers") Is Nothing Then Me.SetCollection("UMUsers", New UMUsers(Me))
            Return DirectCast(Me.GetCollection("UMUsers"), UMUsers)
        End Get
    End Property

    ''' <summary>
    ''' Separate cache entry from UMUsers; the flag from the first call is the one kept.
    ''' </summary>
    Public ReadOnly Property UMUsersNld(ByVal noLoadData As Boolean) As UMUsers Implements IUserMngmtManager.UMUsersNld
        Get
            If Me.GetCollection("UMUsersNld") Is Nothing Then Me.SetCollection("UMUsersNld", New UMUsers(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMUsersNld"), UMUsers)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMWindows".
    ''' </summary>
    Public ReadOnly Property UMWindows As UMWindows Implements IUserMngmtManager.UMWindows
        Get
            If Me.GetCollection("UMWindows") Is Nothing Then Me.SetCollection("UMWindows", New UMWindows(Me))
            Return DirectCast(Me.GetCollection("UMWindows"), UMWindows)
        End Get
    End Property

    Public ReadOnly Property UMWindowsNld(ByVal noLoadData As Boolean) As UMWindows Implements IUserMngmtManager.UMWindowsNld
        Get
            If Me.GetCollection("UMWindowsNld") Is Nothing Then Me.SetCollection("UMWindowsNld", New UMWindows(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMWindowsNld"), UMWindows)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMWindowsToGroups".
    ''' </summary>
    Public ReadOnly Property UMWindowsToGroups As UMWindowsToGroups Implements IUserMngmtManager.UMWindowsToGroups
        Get
            If Me.GetCollection("UMWindowsToGroups") Is Nothing Then Me.SetCollection("UMWindowsToGroups", New UMWindowsToGroups(Me))
            Return DirectCast(Me.GetCollection("UMWindowsToGroups"), UMWindowsToGroups)
        End Get
    End Property

    Public ReadOnly Property UMWindowsToGroupsNld(ByVal noLoadData As Boolean) As UMWindowsToGroups Implements IUserMngmtManager.UMWindowsToGroupsNld
        Get
            If Me.GetCollection("UMWindowsToGroupsNld") Is Nothing Then Me.SetCollection("UMWindowsToGroupsNld", New UMWindowsToGroups(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMWindowsToGroupsNld"), UMWindowsToGroups)
        End Get
    End Property

    ''' <summary>
    ''' Same create-once pattern, keyed "UMWindowsToModules".
    ''' </summary>
    Public ReadOnly Property UMWindowsToModules As UMWindowsToModules Implements IUserMngmtManager.UMWindowsToModules
        Get
            If Me.GetCollection("UMWindowsToModules") Is Nothing Then Me.SetCollection("UMWindowsToModules", New UMWindowsToModules(Me))
            Return DirectCast(Me.GetCollection("UMWindowsToModules"), UMWindowsToModules)
        End Get
    End Property

    ''' <summary>
    ''' Last Nld variant. Like the others, the noLoadData from the first call decides how the cached
    ''' collection is built.
    ''' </summary>
    Public ReadOnly Property UMWindowsToModulesNld(ByVal noLoadData As Boolean) As UMWindowsToModules Implements IUserMngmtManager.UMWindowsToModulesNld
        Get
            If Me.GetCollection("UMWindowsToModulesNld") Is Nothing Then Me.SetCollection("UMWindowsToModulesNld", New UMWindowsToModules(Me, noLoadData))
            Return DirectCast(Me.GetCollection("UMWindowsToModulesNld"), UMWindowsToModules)
        End Get
    End Property


End Class
