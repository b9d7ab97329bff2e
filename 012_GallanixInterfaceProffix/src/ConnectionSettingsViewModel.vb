Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Input
Imports Ixtelix.Core.Logging
Imports Ixtelix.Windows.Controls.Core

''' <summary>
''' A settings view model loads connection values from the application settings, writes each change
''' straight back, and offers a command that tests a login with them. Every property setter raises
''' OnPropertyChanged only when the value differs, and the override of that method persists the
''' matching setting before notifying listeners. The password is stored encrypted behind an "Enc:"
''' marker: the override writes that form and the constructor reads it back. TestConnectionCommand
''' is enabled only while ValidSettings holds, and its handler logs in with the current values and
''' reports the outcome in a message box.
''' </summary>
Public Class ConnectionSettingsViewModel
    Inherits ViewModelBase

    Private ReadOnly log As SimpleLogger
    ''' <summary>
    ''' Each assignment below goes through its setter, and the backing fields start as Nothing, so
    ''' every non-null loaded value counts as a change and is saved again; this rewrites a
    ''' clear-text password in the marked, encrypted form.
    ''' </summary>
    Sub New(log As SimpleLogger)
        BaseUrl = My.Settings.BaseUrl
        Database = My.Settings.Database
        Username = My.Settings.Username
        ' The password is kept encrypted; a value without the marker was stored in clear text
        ' before and is read as it is.
        Password = If(My.Settings.Password.StartsWith("Enc:"), Ixtelix.Core.TripleDES.Decrypt(Convert.FromBase64String(My.Settings.Password.Substring(4))), My.Settings.Password)
        PxModule = My.Settings.PxModule
        ' The settings key is spelled DeptorAccount; OnPropertyChanged writes back to that same
        ' key.
        DebtorAccount = My.Settings.DeptorAccount
        Me.log = log
    End Sub


    Property BaseUrl As String
        Get
            Return _BaseUrl
        End Get
        Set(value As String)
            ' Object.Equals also handles Nothing, so assigning the current value raises no
            ' notification and causes no save; the other five setters follow the same pattern.
            If Not Object.Equals(_BaseUrl, value) Then
                _BaseUrl = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _BaseUrl As String
    Property Database As String
        Get
            Return _Database
        End Get
        Set(value As String)
            If Not Object.Equals(_Database, value) Then
                _Database = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _Database As String
    Property Username As String
        Get
            Return _Username
        End Get
        Set(value As String)
            If Not Object.Equals(_Username, value) Then
                _Username = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _Username As String
    Property Password As String
        Get
            Return _Password
        End Get
        Set(value As String)
            If Not Object.Equals(_Password, value) Then
                _Password = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _Password As String
    Property PxModule As String
        Get
            Return _PxModule
        End Get
        Set(value As String)
            If Not Object.Equals(_PxModule, value) Then
                _PxModule = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _PxModule As String
    Property DebtorAccount As String
        Get
            Return _DebtorAccount
        End Get
        Set(value As String)
            If Not Object.Equals(_DebtorAccount, value) Then
                _DebtorAccount = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Private _DebtorAccount As String

    ''' <summary>
    ''' The 32 hash bytes become 64 lowercase hex characters; x2 pads, so byte 10 becomes "0a".
    ''' </summary>
    Public Function ToSha256Hex(input As String) As String
        Using sha256 = Global.System.Security.Cryptography.SHA256.Create()
            ' Hashing works on the UTF-8 bytes, so a character outside ASCII contributes more than
            ' one byte to the hash input.
            Dim bytes = Text.Encoding.UTF8.GetBytes(input)
            Dim hash = sha256.ComputeHash(bytes)
            ' The capacity is set to the final length, 32 bytes times 2, which is 64 characters.
            Dim sb As New Text.StringBuilder(hash.Length * 2)
            For Each b In hash
                sb.AppendFormat("{0:x2}", b)
            Next
            Return sb.ToString()
        End Using
    End Function

    ''' <summary>
    ''' Gates the test command; Password and DebtorAccount may be empty.
    ''' </summary>
    Private Function ValidSettings() As Boolean
        ' Whitespace-only text counts as missing, so a value of "  " disables the command just as
        ' an empty one does.
        If String.IsNullOrWhiteSpace(BaseUrl) Then Return False
        If String.IsNullOrWhiteSpace(Database) Then Return False
        If String.IsNullOrWhiteSpace(Username) Then Return False
        If String.IsNullOrWhiteSpace(PxModule) Then Return False
        Return True
    End Function

    Protected Overrides Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName> Optional propertyName As String = Nothing)
        ' A named change is saved at once; other names are only forwarded, and an empty name is
        ' neither saved nor forwarded.
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            Select Case propertyName
                Case NameOf(BaseUrl)
                    My.Settings.BaseUrl = BaseUrl
                    My.Settings.Save()
                Case NameOf(Database)
                    My.Settings.Database = Database
                    My.Settings.Save()
                Case NameOf(Username)
                    My.Settings.Username = Username
                    My.Settings.Save()
                Case NameOf(Password)
                    ' The stored form is the marker followed by the Base64 of the encrypted bytes;
                    ' the constructor's Substring(4) skips exactly the four marker characters
                    ' before decoding.
                    My.Settings.Password = "Enc:" & Convert.ToBase64String(Ixtelix.Core.TripleDES.Encrypt(Password))
                    My.Settings.Save()
                Case NameOf(PxModule)
                    My.Settings.PxModule = PxModule
                    My.Settings.Save()
                Case NameOf(DebtorAccount)
                    My.Settings.DeptorAccount = DebtorAccount
                    My.Settings.Save()
            End Select
            ' Listeners are notified only after the value has been saved.
            MyBase.OnPropertyChanged(propertyName)
        End If
    End Sub

    Private _TestConnection As ICommand
    ''' <summary>
    ''' The command is created once and cached, so every binding that reads this property gets the
    ''' same instance.
    ''' </summary>
    Public ReadOnly Property TestConnectionCommand As ICommand
        Get
            If _TestConnection Is Nothing Then
                ' CanExecute re-checks the required fields, so the button stays disabled until
                ' they are filled.
                _TestConnection = New RelayCommand(Sub() TestConnection(), Function()
                                                                               If Not ValidSettings() Then
                                                                                   Return False
                                                                               End If
                                                                               Return True
                                                                           End Function)
            End If
            Return _TestConnection
        End Get
    End Property

    ''' <summary>
    ''' Async Sub, so any exception must be caught here or it escapes to the UI thread.
    ''' </summary>
    Private Async Sub TestConnection()
        Try
            ' The client is disposed only after the message box closes, because each message box
            ' is shown inside the Using block.
            Using client As New ProffixClient(BaseUrl, log)
                ' "FI, DEB" becomes {"FI","DEB"}; empty entries between commas are dropped.
                Dim mods = PxModule.Split({","c}, StringSplitOptions.RemoveEmptyEntries) _
                           .Select(Function(m) m.Trim()).ToArray()
                ' The password goes out as its SHA-256 hex, not as typed.
                Dim result = Await client.LoginAsync(Database, Username, Me.ToSha256Hex(Password), mods)
                ' A failed login that does not throw shows the client's ErrorMessage after a blank
                ' line; a thrown exception is handled by the Catch block below.
                If result.Success Then
                    MessageBox.Show("Verbindung erfolgreich hergestellt.", "Verbindungstest", MessageBoxButton.OK,
                                    MessageBoxImage.Information)
                Else
                    MessageBox.Show(
                        $"Verbindung konnte nicht hergestellt werden:{Environment.NewLine}{Environment.NewLine}{result.ErrorMessage}",
                        "Verbindungsfehler", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            End Using
        Catch ex As Exception
            ' Both failure paths use the same heading, so the user sees one kind of error dialog
            ' whether the login was refused or the call threw.
            Dim errorMessage As String = $"Verbindung konnte nicht hergestellt werden:{Environment.NewLine}{Environment.NewLine}{ex.Message}"
            ' Inner message is appended because the outer one often lacks the cause.
            If ex.InnerException IsNot Nothing Then
                errorMessage &= $"{Environment.NewLine}{Environment.NewLine}Details: {ex.InnerException.Message}"
            End If
            MessageBox.Show(errorMessage, "Verbindungsfehler", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub

End Class
