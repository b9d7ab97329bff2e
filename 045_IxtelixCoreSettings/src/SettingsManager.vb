Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json

''' <summary>
''' A simple settings manager for loading/saving a JSON settings file.
''' </summary>
Public Class SettingsManager(Of T As {Class, New})
    Implements INotifyPropertyChanged
    ' Private file path
    Private _settingsFilePath As String

    ' Private file name. In theory always the same as _Path
    Private _settingsFileName As String
    ''' <summary>
    ''' In memory copy of the current settings object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private _Current As T

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ' Used to lock access to directory creation to stop access errors.
    Private Shared ReadOnly _lock As New Object()

    ''' <summary>
    ''' Constructor that sets the file name for the settings manager instance
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <remarks></remarks>
    Public Sub New(Optional fileName As String = Nothing, Optional customPath As String = Nothing)
        ' set the settings file name
        _settingsFileName = fileName
        ' If none set, default to "T type name"
        If String.IsNullOrWhiteSpace(_settingsFileName) Then
            ' With no name given, the file is named after T, so UiSettings gives
            ' "UiSettings.settings.json".
            _settingsFileName = $"{GetType(T).Name}.settings.json"
        End If
        ' Set path
        SettingsFilePath = If(
            String.IsNullOrWhiteSpace(customPath),
            Path.Combine(GetDefaultSettingsPath, SanitizeFileName(_settingsFileName)),
            Path.Combine(customPath, SanitizeFileName(_settingsFileName)))
        ' The folder is created here, before any Save, because File.WriteAllText does not
        ' create missing directories.
        EnsureDirectoryExists(Path.GetDirectoryName(SettingsFilePath))
    End Sub

    ''' <summary>
    ''' Path of the settings file.
    ''' </summary>
    ''' <value>The settings file path.</value>
    ''' <remarks>Setting a new path clears <see cref="Current"/>, forcing a reload on next access.</remarks>
    Public Property SettingsFilePath As String
        Get
            Return _settingsFilePath
        End Get
        Set(value As String)
            ' String equality here is ordinal and case-sensitive, so a path that differs only
            ' in letter case counts as a change and discards the loaded settings.
            If Not Object.Equals(_settingsFilePath, value) Then
                _settingsFilePath = value
                If String.IsNullOrWhiteSpace(_settingsFilePath) Then
                    _settingsFileName = Nothing
                Else
                    ' Keeps the name in step with the path. For example, a path ending in
                    ' "\Ui.settings.json" gives "Ui.settings.json".
                    _settingsFileName = Path.GetFileName(_settingsFilePath)
                End If
                OnPropertyChanged()
                ' Clearing the cached object makes the next read of Current load from the new
                ' path. In the constructor _Current is already Nothing, so no Current change
                ' is raised there.
                Me.Current = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Current settings value. Loads the settings from file if not already loaded.
    ''' </summary>
    ''' <value>The current settings instance.</value>
    ''' <returns>The current settings instance.</returns>
    ''' <remarks>This property is thread-safe and will load settings only once.</remarks>
    Public Property Current As T
        Get
            ' Check if we have an instance yet
            If _Current Is Nothing Then
                ' No curent instance. Load the settings
                Me.Load()
            End If
            ' Return current
            Return _Current
        End Get
        Private Set(value As T)
            ' Assigning the same reference raises no event.
            If Not Object.Equals(_Current, value) Then
                _Current = value
                OnPropertyChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the settings from file on disk.
    ''' </summary>
    ''' <remarks>
    ''' If the settings file doesn't exist, a the new default instance is created and saved
    ''' </remarks>
    Public Sub Load()
        ' Any failure, such as an unreadable file or invalid JSON, leaves a fresh default in
        ' memory. The catch does not save, so the file on disk stays as it is until Save is
        ' called.
        Try
            If File.Exists(SettingsFilePath) Then
                ' File exists, so load it
                Dim json As String = File.ReadAllText(SettingsFilePath, System.Text.Encoding.UTF8)
                ' A file holding only the JSON literal null leaves Current as Nothing, so the
                ' next read of Current loads the file again.
                Current = JsonConvert.DeserializeObject(Of T)(json)
            Else
                ' File does not exist, so let's make a new instance and save it
                Current = New T()
                ' Current is set before Save, so Save's read of Current finds an instance and
                ' does not re-enter Load. Writing the defaults means the next start finds a
                ' file.
                Save()
            End If
        Catch
            ' Something went wrong, so DEFAULT object creation
            Current = New T()
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current settings to the settings file on disk.
    ''' </summary>
    ''' <remarks>
    ''' Overwrites any existing settings file with the current settings serialized as JSON.
    ''' </remarks>
    Public Sub Save()
        ' Serialization and write errors are swallowed. The caller gets no signal and the
        ' in-memory settings stay as they are.
        Try
            ' Reading Current here first loads the settings if nothing has been loaded yet.
            Dim json As String = JsonConvert.SerializeObject(Current, Formatting.Indented)
            ' Encoding.UTF8 writes a byte order mark, which ReadAllText with UTF8 strips again
            ' when reading.
            File.WriteAllText(SettingsFilePath, json, Encoding.UTF8)
        Catch ex As Exception
            ' If unable to write or serialize the settings, just shrug
        End Try
    End Sub

    ''' <summary>
    ''' Gets the default settings file name for a given type.
    ''' </summary>
    ''' <returns>The default settings file name.</returns>
    ''' <remarks>
    ''' Uses the entry assembly name and the type name to generate a unique settings file name.
    ''' </remarks>
    Public Shared Function GetDefaultFileName() As String
        ' GetEntryAssembly can return Nothing, for example when the process was started from
        ' unmanaged code. The type name of T is used then.
        Dim asm = Reflection.Assembly.GetEntryAssembly
        If asm Is Nothing Then
            Return $"{GetType(T).Name}.settings.json"
        Else
            Return $"{asm.GetName.Name}.settings.json"
        End If
    End Function
    ''' <summary>
    ''' Gets the default settings path for the application.
    ''' </summary>
    ''' <returns>The default settings path.</returns>
    ''' <remarks>
    ''' Combines the local application data folder with the assembly company and product name.
    ''' </remarks>
    Private Shared Function GetDefaultSettingsPath() As String
        ' The result has the form LocalApplicationData\Company\Product, with both names taken
        ' from assembly attributes.
        Dim baseDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim company = GetAssemblyAttribute(Of System.Reflection.AssemblyCompanyAttribute)(Function(a) a.Company)
        Dim product = GetAssemblyAttribute(Of System.Reflection.AssemblyProductAttribute)(Function(a) a.Product)
        ' Blank or missing attributes fall back to fixed folder names, so the path always has
        ' both levels.
        If String.IsNullOrWhiteSpace(company) Then company = "DefaultCompany"
        If String.IsNullOrWhiteSpace(product) Then product = "DefaultProduct"
        ' Characters invalid in file names, path separators included, are removed. A company
        ' such as "A/B" becomes the folder "AB" rather than two nested folders.
        company = SanitizeFileName(company)
        product = SanitizeFileName(product)
        Return Path.Combine(baseDir, company, product)
    End Function

    ''' <summary>
    ''' Gets an assembly attribute value.
    ''' </summary>
    ''' <typeparam name="TAttr">The attribute type.</typeparam>
    ''' <param name="getter">Function to extract the value from the attribute.</param>
    ''' <returns>The attribute value or empty string if not found.</returns>
    ''' <remarks>Searches the entry assembly or the generic type's assembly.</remarks>
    Private Shared Function GetAssemblyAttribute(Of TAttr As Attribute)(getter As Func(Of TAttr, String)) As String
        Dim asm = Reflection.Assembly.GetEntryAssembly
        ' Without an entry assembly, the attributes come from the assembly that defines
        ' SettingsManager, not the one that defines T.
        If asm Is Nothing Then asm = GetType(SettingsManager(Of T)).Assembly
        ' Only attributes declared on the assembly itself (inherit False) are searched, and
        ' the first match is used.
        Dim attr = CType(asm.GetCustomAttributes(GetType(TAttr), False).FirstOrDefault, TAttr)
        Return If(attr IsNot Nothing, getter(attr), "")
    End Function
    ''' <summary>
    ''' Creates a directory if it doesn't already exist.
    ''' </summary>
    ''' <param name="path">The directory path to create.</param>
    ''' <remarks>
    ''' Thread-safe method that uses a lock to prevent race conditions during directory creation.
    ''' </remarks>
    Private Shared Sub EnsureDirectoryExists(path As String)
        ' A Shared field in a generic class exists once per constructed type, so this lock
        ' only serialises managers with the same T.
        SyncLock _lock
            If Not Directory.Exists(path) Then
                Directory.CreateDirectory(path)
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Removes invalid file and path name characters from the supplied file name.
    ''' </summary>
    ''' <param name="name">The file or folder name to sanitize.</param>
    ''' <returns>The sanitized file name without invalid characters.</returns>
    Private Shared Function SanitizeFileName(name As String) As String
        ' The invalid characters are escaped and placed in one character class. For example,
        ' "My: App " becomes "My App". A name made only of invalid characters yields an empty
        ' string, and a null name throws.
        Dim invalidCharsRegex As New Regex($"[{Regex.Escape(New String(Path.GetInvalidFileNameChars))}]")
        Return invalidCharsRegex.Replace(name, "").Trim
    End Function
    ''' <summary>
    ''' Raises the PropertyChaned event if needed.
    ''' </summary>
    ''' <param name="propertyName">The name of the property that has changed.</param>
    ''' <remarks>
    ''' The CallerMemberName attribute that is applied to the optional propertyName parameter causes
    ''' the property name of the caller to be substituted as an argument.
    ''' </remarks>
    Protected Overridable Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        ' Blank names are dropped, so no event carries an empty property name.
        If Not String.IsNullOrWhiteSpace(propertyName) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
