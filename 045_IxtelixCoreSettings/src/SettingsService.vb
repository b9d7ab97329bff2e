''' <summary>
''' Provides helpers for accessing application settings
''' </summary>
Public NotInheritable Class SettingsService
    ''' <summary>
    ''' Managers of different T share this map as Object. Keys compare case-insensitively, so
    ''' keys that differ only in letter case return the same manager.
    ''' </summary>
    Private Shared ReadOnly _instances As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly _syncRoot As New Object()

    ''' <summary>
    ''' Gets the <see cref="SettingsManager(Of T)"/> for the specified type.
    ''' </summary>
    ''' <typeparam name="T">The type of settings to manage.</typeparam>
    ''' <param name="fileName">Optional file name for the settings file.</param>
    ''' <param name="customPath">Optional custom path for the settings file.</param>
    ''' <param name="key">Optional key to identify the settings manager instance.</param>
    ''' <returns>The <see cref="SettingsManager(Of T)"/> instance.</returns>
    Public Shared Function GetManager(Of T As {Class, New})(Optional fileName As String = Nothing, Optional customPath As String = Nothing, Optional key As String = Nothing) As SettingsManager(Of T)
        ' Example default key: "Ixtelix.Core.Settings.UiSettings||UiMyApp.settings.json" when
        ' there is no custom path. A key already used for another T makes the DirectCast below
        ' throw InvalidCastException.
        Dim instanceKey As String = If(String.IsNullOrWhiteSpace(key), GetDefaultKey(Of T)(fileName, customPath), key)
        ' The check and insert run under one lock, so concurrent callers get a single manager
        ' per key.
        SyncLock _syncRoot
            If Not _instances.ContainsKey(instanceKey) Then
                Dim manager As New SettingsManager(Of T)(If(String.IsNullOrWhiteSpace(fileName), $"{GetType(T).Name}.settings.json", fileName),
                                                         customPath)
                _instances(instanceKey) = manager
            End If
            Return DirectCast(_instances(instanceKey), SettingsManager(Of T))
        End SyncLock
    End Function

    Private Shared Function GetDefaultKey(Of T)(fileName As String, customPath As String) As String
        Return $"{GetType(T).FullName}|{customPath}|{fileName}"
    End Function
End Class
