' Edits user records from the manager's user collection and keeps related state in step with the
' selected user: company access rows, the group list, login history, and a list of directory
' users. The base class holds the selection as Current; CurrentUser mirrors it, and the
' CurrentUserChanged method and the CurrentChanged handler keep the two in step. The constructor
' picks up the existing selection or creates a new user, then loads groups and companies. Save
' checks that the login is unique and that the password confirmation matches, then stores the user
' and only after that writes the company assignments. Directory users are queried live on every
' read of ADUsers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Input
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools

''' <summary>
''' Inherits Current, ItemsSource and the CurrentChanged event from MainViewModel; most members here
''' read or write CurrentUser rather than Current directly.
''' </summary>
Public Class UserViewModel

    Inherits MainViewModel


    ''' <summary>
    ''' The order matters: Current is read only after the base constructor has been handed the user
    ''' collection, and LoadCompanies runs last because it reads CurrentUser.Key, which CreateNew
    ''' guarantees when nothing was selected.
    ''' </summary>
    Public Sub New(manager As UserMngmtManager)
        MyBase.New(manager.UMUsers)
        If manager Is Nothing Then Throw New ArgumentNullException("manager")
        _Manager = manager
        _userName = Environment.UserName
        If Current IsNot Nothing Then
            _currentUser = CType(Current, UMUser)
            ' Snapshot of the stored password for the selected user; it is refreshed again on user
            ' change (non-AD only) and after a successful save.
            CurrentUserPassword = _currentUser.Password
        End If

        ' With no selection, a fresh user is created and flagged as having a changed password, so
        ' Save demands a matching confirmation.
        If _currentUser Is Nothing Then
            CreateNew()
            _isPasswordChanged = True
        Else
            _isPasswordChanged = False
        End If

        UpdateUserGroupCollection()
        LoadCompanies()
    End Sub

    ''' <summary>
    ''' Builds and immediately saves a default, non-license group named Administrator; CreateNew
    ''' calls it only when no groups exist at all, so a new user always has a default group to point
    ''' at.
    ''' </summary>
    Private Sub CreateAdmintUserGroup()
        Dim group = Manager.UMGroups.AddNew()
        group.Groupname = "Administrator"
        group.GroupRemarks = "Administrator"
        group.IsGroupDefault = True
        group.IsLicenseGroup = False
        group.Save(False)
    End Sub
    ''' <summary>
    ''' Returns the key of the first group flagged as default, or Guid.Empty when no group carries
    ''' the flag, which leaves the new user without a real group.
    ''' </summary>
    Private Function SearchDefaultGroup() as Guid

        Dim defaultGroup = Manager.UMGroups.FirstOrDefault(Function(Group) Group.IsGroupDefault.Value)
        If defaultGroup IsNot Nothing
            Return defaultGroup.Key
        end if
        return Guid.Empty
    End Function

    ''' <summary>
    ''' Backing field for CurrentUser; it can be filled lazily from Current by the getter.
    ''' </summary>
    Private _currentUser As UMUser
    Private _confirmPass As String
    ''' <summary>
    ''' Windows account name captured once at construction; it is the sAMAccountName used to locate
    ''' the current user in the directory.
    ''' </summary>
    Private ReadOnly _userName As String
    ''' <summary>
    ''' Gates the password confirmation check in Save; true for new users and cleared after Save and
    ''' Cancel.
    ''' </summary>
    Private _isPasswordChanged As Boolean
    Private _selectedCompany As IUMRow
    Private _selectedADUser As ADUser
    Private _selectedUser As UMUser
    Private _userGroupCollection As ObservableCollection(Of UMGroup)
    Private _Manager As UserMngmtManager
    Public ReadOnly Property Manager() As UserMngmtManager
        Get
            Return _Manager
        End Get
    End Property

    ''' <summary>
    ''' Grid source for company checkboxes; it is swapped between a freshly built list
    ''' (LoadCompanies) and Manager.CompaniesCollection (UpdateCompanyToUser, ResetDGCollection),
    ''' and the view is refreshed after each swap.
    ''' </summary>
    Public Property DGCompaniesCollection As CollectionViewSource = New CollectionViewSource()

    Public Property DGUserHistory As ObservableCollection(Of UMLCProof) = New ObservableCollection(Of UMLCProof)

    ''' <summary>
    ''' The getter lazily adopts Current when the field is empty; the setter reacts only to a
    ''' different instance and then pushes it back into Current via CurrentUserChanged.
    ''' </summary>
    Public Property CurrentUser As UMUser
        Get
            If _currentUser Is Nothing Then _currentUser = CType(Current, UMUser)
            Return _currentUser
        End Get
        Set(value As UMUser)
            If Not Equals(_currentUser, value) Then
                _currentUser = value
                CurrentUserChanged()
            End If
        End Set
    End Property

    Public Property ConfirmPass As String
        Get
            Return _confirmPass
        End Get
        Set(value As String)
            If Not String.Equals(_confirmPass, value) Then
                _confirmPass = value
                OnPropertyChanged("ConfirmPass")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each read runs the full directory search again and returns a new collection; nothing is
    ''' cached.
    ''' </summary>
    Public ReadOnly Property ADUsers As ObservableCollection(Of ADUser)
        Get
            Return GetADUsers()
        End Get
    End Property
    Public Property IsPasswordChanged As Boolean
        Get
            Return _isPasswordChanged
        End Get
        Set(value As Boolean)
            If Not Equals(_isPasswordChanged, value) Then
                _isPasswordChanged = value
                OnPropertyChanged("IsPasswordChanged")
            End If
        End Set
    End Property

    Public Property SelectedCompany As IUMRow
        Get
            Return _selectedCompany
        End Get
        Set(value As IUMRow)
            If Not Equals(_selectedCompany, value) Then
                _selectedCompany = value
                OnPropertyChanged("SelectedCompany")
            End If
        End Set
    End Property

    Public Property SelectedADUser As ADUser
        Get
            Return _selectedADUser
        End Get
        Set(value As ADUser)
            If Not Equals(_selectedADUser, value) Then
                _selectedADUser = value
                OnPropertyChanged("SelectedADUser")
            End If
        End Set
    End Property

    Public Property SelectedUser As UMUser
        Get
            Return _selectedUser
        End Get
        Set(value As UMUser)
            If Not Equals(_selectedUser, value) Then
                _selectedUser = value
                OnPropertyChanged("SelectedUser")
            End If
        End Set
    End Property

    Public Property UserGroupCollection As ObservableCollection(Of UMGroup)
        Get
            Return _userGroupCollection
        End Get
        Set(value As ObservableCollection(Of UMGroup))
            If Not Equals(_userGroupCollection, value) Then
                _userGroupCollection = value
                OnPropertyChanged("UserGroupCollection")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last loaded or saved password of the current user; AD-login users keep whatever value was
    ''' there before.
    ''' </summary>
    Public Property CurrentUserPassword As String = Nothing

#Region " Global Adressbuch "
    ''' <summary>
    ''' Runs three directory steps: find the current Windows user, find the groups that contain that
    ''' user, then collect users from each of those groups. An empty collection is returned when the
    ''' user cannot be found or has no distinguishedName.
    ''' </summary>
    Private Function GetADUsers() As ObservableCollection(Of ADUser)
        Dim collection As New ObservableCollection(Of ADUser)
        ' Shared across all groups so a person who belongs to several groups appears once, keyed
        ' by SID; for example, a user in groups A and B is added from A and skipped in B.
        Dim addedUserSIDs As New HashSet(Of String)()

        ' A DirectoryEntry with no path is the search root for all three queries and is disposed
        ' when the search finishes.
        Using domainRoot As New DirectoryEntry()
            Dim currentUserResult = FindCurrentADUser(domainRoot)
            If currentUserResult Is Nothing Then Return collection

            Dim currentUserDistinguishedName = GetStringProperty(currentUserResult, "distinguishedName")
            If String.IsNullOrWhiteSpace(currentUserDistinguishedName) Then Return collection

            For Each groupDistinguishedName In FindGroupDistinguishedNames(domainRoot, currentUserDistinguishedName)
                AddGroupUsers(domainRoot, groupDistinguishedName, collection, addedUserSIDs)
            Next
        End Using

        Return collection
    End Function

    Private Function FindCurrentADUser(domainRoot As DirectoryEntry) As SearchResult
        Using searcher As New DirectorySearcher(domainRoot)
            ' A nonzero PageSize makes DirectorySearcher request paged results, so result sets
            ' larger than one server page are still returned in full.
            searcher.PageSize = 1000
            ' The account name is escaped so characters such as * or parentheses are matched
            ' literally instead of changing the filter.
            searcher.Filter =
                $"(&(objectCategory=person)(objectClass=user)(sAMAccountName={EscapeLdapFilterValue(_userName)}))"
            searcher.PropertiesToLoad.Add("distinguishedName")
            Return searcher.FindOne()
        End Using
    End Function

    Private Function FindGroupDistinguishedNames(domainRoot As DirectoryEntry,
                                                 userDistinguishedName As String) As IEnumerable(Of String)
        Dim groupDistinguishedNames As New List(Of String)()

        Using searcher As New DirectorySearcher(domainRoot)
            searcher.PageSize = 1000
            ' Selects groups whose member attribute matches the user's distinguishedName through
            ' the given matching rule; only each group's distinguishedName is loaded.
            searcher.Filter =
                $"(&(objectClass=group)(member:1.2.840.113556.1.4.1941:={EscapeLdapFilterValue(userDistinguishedName)}))"
            searcher.PropertiesToLoad.Add("distinguishedName")

            Using results = searcher.FindAll()
                For Each result As SearchResult In results
                    Dim groupDistinguishedName = GetStringProperty(result, "distinguishedName")
                    If Not String.IsNullOrWhiteSpace(groupDistinguishedName) Then
                        groupDistinguishedNames.Add(groupDistinguishedName)
                    End If
                Next
            End Using
        End Using

        Return groupDistinguishedNames
    End Function

    Private Sub AddGroupUsers(domainRoot As DirectoryEntry,
                              groupDistinguishedName As String,
                              ADUsers As ObservableCollection(Of ADUser),
                              addedUserSIDs As HashSet(Of String))
        Using searcher As New DirectorySearcher(domainRoot)
            searcher.PageSize = 1000
            ' Requires a person/user object that is a member of the group and has a displayName,
            ' excludes accounts whose sAMAccountName starts with SM_, and excludes entries
            ' matching the userAccountControl clause.
            searcher.Filter =
                "(&(objectCategory=person)(objectClass=user)" &
                $"(memberOf={EscapeLdapFilterValue(groupDistinguishedName)})" &
                "(displayName=*)(!(sAMAccountName=SM_*))" &
                "(!(userAccountControl:1.2.840.113556.1.4.803:=2)))"
            searcher.PropertiesToLoad.Add("displayName")
            searcher.PropertiesToLoad.Add("userPrincipalName")
            searcher.PropertiesToLoad.Add("sAMAccountName")
            searcher.PropertiesToLoad.Add("objectSid")

            Using results = searcher.FindAll()
                For Each result As SearchResult In results
                    Dim sidKey = GetSidKey(result)
                    ' Entries without a usable SID are skipped, and so are SIDs already added from
                    ' an earlier group.
                    If String.IsNullOrWhiteSpace(sidKey) OrElse addedUserSIDs.Contains(sidKey) Then
                        Continue For
                    End If

                    Dim displayName = GetStringProperty(result, "displayName")
                    Dim samAccountName = GetStringProperty(result, "sAMAccountName")
                    ' Display name and account name are both required; the user principal name is
                    ' optional and may stay Nothing.
                    If String.IsNullOrWhiteSpace(displayName) OrElse String.IsNullOrWhiteSpace(samAccountName) Then
                        Continue For
                    End If

                    ADUsers.Add(New ADUser With {
                        .DisplayName = displayName,
                        .UserPrincipalName = GetStringProperty(result, "userPrincipalName"),
                        .SamAccountName = samAccountName
                    })
                    ' The SID is recorded only once the user has actually been added.
                    addedUserSIDs.Add(sidKey)
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Returns the first value of a property as a string, or Nothing when the property is missing
    ''' or has no values.
    ''' </summary>
    Private Shared Function GetStringProperty(result As SearchResult, propertyName As String) As String
        If Not result.Properties.Contains(propertyName) OrElse result.Properties(propertyName).Count = 0 Then
            Return Nothing
        End If

        Return Convert.ToString(result.Properties(propertyName)(0))
    End Function

    ''' <summary>
    ''' objectSid arrives as a byte array; Base64 turns it into a string key for the HashSet.
    ''' Nothing is returned when the attribute is missing or is not a byte array.
    ''' </summary>
    Private Shared Function GetSidKey(result As SearchResult) As String
        If Not result.Properties.Contains("objectSid") OrElse result.Properties("objectSid").Count = 0 Then
            Return Nothing
        End If

        Dim sid = TryCast(result.Properties("objectSid")(0), Byte())
        If sid Is Nothing Then
            Return Nothing
        End If

        Return Convert.ToBase64String(sid)
    End Function

    ''' <summary>
    ''' Backslash is replaced first so the backslashes introduced by later replacements are not
    ''' escaped again; for example, a*b becomes a\2ab. Nothing becomes an empty string.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(value As String) As String
        If value Is Nothing Then Return String.Empty

        Return value.Replace("\", "\5c").
                     Replace("*", "\2a").
                     Replace("(", "\28").
                     Replace(")", "\29").
                     Replace(ChrW(0), "\00")
    End Function
#End Region

#Region "UserToCompany/Selectioncheck"

    ' Update CompaniesToUserTable
    Private Sub UpdateCompanyToUser()
        ' Update FirstTime a CompaniesToUser
        If CurrentUser.IsMandant Then
            ' Mandant users get one row per company: a missing row is created with the checkbox
            ' state and an edit stamp of the current time and Windows user, while an existing row
            ' only has its access flag updated. Each row is saved immediately.
            For Each Company In Manager.CompaniesCollection
                ' The row is matched on the user and company key pair, with one linear search per
                ' company.
                Dim CompanyToUser = Manager.UMCompaniesToUsers.FirstOrDefault(Function(Comp) Comp.Userkey = CurrentUser.Key AndAlso Comp.Companykey = Company.Key)
                If CompanyToUser Is Nothing Then
                    Dim newCToUser = Manager.UMCompaniesToUsers.AddNew()
                    newCToUser.Userkey = CurrentUser.Key
                    newCToUser.Companykey = Company.Key
                    newCToUser.Accessallowed = Company.IsSelectedCompany
                    newCToUser.DateEdited = Date.Now
                    newCToUser.UserEdited = Environment.UserName
                    newCToUser.Save(False)
                Else
                    CompanyToUser.Accessallowed = Company.IsSelectedCompany
                    CompanyToUser.Save(False)
                End If
            Next
        Else
            ' Non-mandant users get no new rows; every existing row is set to no access and the
            ' company checkbox is cleared, so earlier grants are revoked.
            For Each Company In Manager.CompaniesCollection
                Dim CompanyToUser = Manager.UMCompaniesToUsers.FirstOrDefault(Function(Comp) Comp.Userkey = CurrentUser.Key AndAlso Comp.Companykey = Company.Key)
                If CompanyToUser IsNot Nothing Then
                    CompanyToUser.Accessallowed = False
                    Company.IsSelectedCompany = False
                    CompanyToUser.Save(False)
                End If
            Next

        End If
        DGCompaniesCollection.Source = Manager.CompaniesCollection
        DGCompaniesCollection.View.Refresh()
    End Sub

    ''' <summary>
    ''' Sets each company's checkbox from the current user's access row, or clears it when no row
    ''' exists, then binds the grid to a new list. It needs a non-null CurrentUser, which the
    ''' constructor and the CurrentChanged handler both ensure before calling it.
    ''' </summary>
    Private Sub LoadCompanies()
        Dim CompanyCollection As New List(Of IUMRow)
        DGCompaniesCollection.Source = Nothing
        For Each Company In Manager.CompaniesCollection
            Dim CompanyToUser = Manager.UMCompaniesToUsers.FirstOrDefault(Function(Comp) Comp.Userkey = CurrentUser.Key AndAlso Comp.Companykey = Company.Key)
            If CompanyToUser IsNot Nothing Then
                Company.IsSelectedCompany = CompanyToUser.Accessallowed
            Else
                Company.IsSelectedCompany = False
            End If
            CompanyCollection.Add(Company)
        Next
        DGCompaniesCollection.Source = CompanyCollection
        DGCompaniesCollection.View.Refresh()
    End Sub

    ''' <summary>
    ''' Clears every company checkbox; it is used for a brand-new user or when nothing is selected.
    ''' </summary>
    Private Sub ResetDGCollection()

        For Each Company In Manager.CompaniesCollection
            If Company.IsSelectedCompany Then Company.IsSelectedCompany = False
        Next
        DGCompaniesCollection.Source = Manager.CompaniesCollection
        DGCompaniesCollection.View.Refresh()
    End Sub

#End Region

#Region "User History"

    ''' <summary>
    ''' Clears first so repeated searches do not accumulate, then lists proofs whose APPLogin equals
    ''' the name exactly, newest first; no match leaves the grid empty.
    ''' </summary>
    Friend Sub SearchHistoryUser(SearchName As String)
        DGUserHistory.Clear()
        For Each proof In Manager.UMLCProofs.Where(Function(User) User.APPLogin = SearchName).OrderByDescending(Function(User) User.SignOnOffTime)
            DGUserHistory.Add(proof)
        Next
    End Sub

#End Region


    ''' <summary>
    ''' Persists a single checkbox toggle at once, but only when an access row already exists;
    ''' without one, the change waits for Save, where UpdateCompanyToUser creates the row.
    ''' </summary>
    Friend Sub ChangeSelectionCompany()
        If selectedCompany Is Nothing Then Exit Sub
        Dim UserCompany = Manager.UMCompaniesToUsers.FirstOrDefault(Function(Company) Company.Userkey = CurrentUser.Key AndAlso Company.Companykey = SelectedCompany.Key)
        If UserCompany IsNot Nothing Then
            UserCompany.Accessallowed = SelectedCompany.IsSelectedCompany
            UserCompany.Save(False)
        End If
    End Sub
    
    ''' <summary>
    ''' Lists only non-license groups. A new collection instance is assigned each time, so the
    ''' property setter always sees a difference and raises the change notification.
    ''' </summary>
    Friend Sub UpdateUserGroupCollection()
        Dim GroupCollection As New List(Of UMGroup)
        Dim TempObject As New ObservableCollection(Of UMGroup)
        GroupCollection = Manager.UMGroups.Where(Function(grp) grp.IsLicenseGroup = False).ToList
        For Each Group In GroupCollection
            TempObject.Add(Group)
        Next
        UserGroupCollection = TempObject
    End Sub

    ''' <summary>
    ''' Setting Current raises CurrentChanged; the handler then finds Current equal to CurrentUser
    ''' and does nothing, which prevents a loop.
    ''' </summary>
    Private Sub CurrentUserChanged()
        If Current IsNot _currentUser Then Current = _currentUser
        If _currentUser IsNot Nothing AndAlso Not _currentUser.IsADLogin Then _
            CurrentUserPassword = _currentUser.Password
        OnPropertyChanged("CurrentUser")
    End Sub

    ''' <summary>
    ''' Reacts to selection changes made through the base class: it adopts the new user and reloads
    ''' that user's company checkboxes, or clears them when the selection becomes Nothing.
    ''' </summary>
    Private Sub UserViewModel_CurrentChanged(sender As Object, e As EventArgs) _
        Handles Me.CurrentChanged
        If Current IsNot CurrentUser Then
            CurrentUser = CType(Current, UMUser)
            If CurrentUser IsNot Nothing Then
                LoadCompanies()
            Else
                ResetDGCollection()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a row to ItemsSource, which must be a UMUsers collection, marks the password as
    ''' changed, clears the confirmation and resets company checkboxes. It then makes sure a default
    ''' group exists: with zero groups, an Administrator group is created first; either way the
    ''' default group's key is assigned, or Guid.Empty when none is flagged.
    ''' </summary>
    Public Overrides Function CreateNew() As Boolean
        Dim newUser As UMUser = CType(ItemsSource, UMUsers).AddNew()
        CurrentUser = newUser
        IsPasswordChanged = True
        ConfirmPass = ""
        ResetDGCollection()
        CurrentUserChanged()
        If Manager.UMGroups.Count = 0 Then
            CreateAdmintUserGroup()
            CurrentUser.GroupKey = SearchDefaultGroup()
        Else
            CurrentUser.GroupKey = SearchDefaultGroup()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Checks run in order: unique login, password confirmation, then CheckData; only after a
    ''' successful user save are the password snapshot and company rows updated. When CheckData
    ''' rejects the data, no explicit Return runs, so the function yields the Boolean default False.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If CurrentUser Is Nothing Then Return False

        ' Another user with the same login blocks the save; the current user is excluded from the
        ' search by Equals.
        Dim existingUser = Manager.UMUsers.FirstOrDefault(Function(user) user.Login = CurrentUser.Login AndAlso Not Equals(user, CurrentUser))
        If existingUser IsNot Nothing Then
            MessageBox.Show(String.Format(UserManagementStrings.MsgInvalidLogin, CurrentUser.Login),
                            UserManagementStrings.TitleInvalidLogin, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        ' Checked only for non-AD logins whose password was changed; for example, password abc
        ' with confirmation abd fails, while the same mismatch with IsPasswordChanged False is
        ' ignored.
        If Not CurrentUser.IsADLogin AndAlso
           Not String.Equals(CurrentUser.Password, ConfirmPass) AndAlso
           IsPasswordChanged Then
            MessageBox.Show(UserManagementStrings.MsgMismatchedPass,
                            UserManagementStrings.TitleMismatchedPass, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return False
        End If

        If DataUIHelper.CheckData(CurrentUser, UserManagementStrings.UserWindowTitle, False, False) Then
            UIServices.SetBusyState()
            Dim success As Boolean = CurrentUser.Save(False)
            If success Then
                CurrentUserPassword = CurrentUser.Password

                UpdateCompanyToUser()

            End If
            ' Cleared whether the save succeeded or not.
            IsPasswordChanged = False
            Return success

        End If


    End Function
    ''' <summary>
    ''' Reverts the row's edits, then re-runs CurrentUserChanged so the password snapshot and
    ''' bindings reflect the reverted values.
    ''' </summary>
    Public Overrides Function Cancel() As Boolean
        If CurrentUser Is Nothing Then Return False

        IsPasswordChanged = False
        CurrentUser.Cancel()
        CurrentUserChanged()
        Return True
    End Function

    ''' <summary>
    ''' Confirmation and deletion are delegated to DeleteWithMsg; this returns True only when that
    ''' call reports success.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If CurrentUser Is Nothing Then Return False

        If DataUIHelper.DeleteWithMsg(CurrentUser, UserManagementStrings.UserWindowTitle) Then
            UIServices.SetBusyState()
            Return True
        End If

        Return False
    End Function

    ' DelegateCommand
    Private _OpenGroupWindow As ICommand

    ''' <summary>
    ''' Created once on first access and always executable.
    ''' </summary>
    Public ReadOnly Property OpenGroupWindow As ICommand
        Get
            If _OpenGroupWindow Is Nothing Then
                _OpenGroupWindow = New RelayCommand(Sub() OpenGroupWin(), Function() True)
            End If
            Return _OpenGroupWindow
        End Get
    End Property

    ''' <summary>
    ''' The group window gets a new GroupViewModel that shares this manager; its ChangedComplete
    ''' event triggers a reload of the group list here.
    ''' </summary>
    Private Sub OpenGroupWin()
        Dim vm = New GroupViewModel(Manager)
        WindowsManager.OpenWindow(Of GroupWindow)(vm, False, "", Nothing)
        If vm IsNot Nothing Then
            AddHandler vm.ChangedComplete, AddressOf HandleChangedComplete
        End If
    End Sub

    Private Sub HandleChangedComplete(sender As Object, e As EventArgs)
        UpdateUserGroupCollection()
    End Sub

    Private _OpenHistoryWindow As ICommand

    ''' <summary>
    ''' Created once and always executable; the history window receives this same view model
    ''' instance.
    ''' </summary>
    Public ReadOnly Property OpenHistoryWindowCommand As ICommand
        Get
            If _OpenHistoryWindow Is Nothing Then
                _OpenHistoryWindow = New RelayCommand(Sub() WindowsManager.OpenWindow(Of HistoryWindow)(Me, False, "", Nothing), Function() True)
            End If
            Return _OpenHistoryWindow
        End Get
    End Property

End Class
