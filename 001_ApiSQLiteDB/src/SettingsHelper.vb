' Builds and looks up application settings keyed by the InternalId enumeration. Each AddNewSetting
' overload passes its typed value to the matching CreateSetting overload, which fixes a
' SettingDataType and hands off to the general CreateSetting. That one turns the value into a
' string, uses the German text from GetDescription as Notes, and the new Setting is appended to
' the caller's collection. GetSetting reads that collection back by numeric id, while
' GetDefaultValue is not used by the creation path, so callers apply defaults themselves.
Imports System.Collections.ObjectModel

Friend Module SettingsHelper
    ''' <summary>
    ''' Supplies the Notes text for a new setting; an id without a case falls to Case Else and gets
    ''' an empty string rather than an error.
    ''' </summary>
    Friend Function GetDescription(internalId As InternalId) As String
        Select Case internalId
            Case InternalId.DeactivateScanEmptyCont
                Return "Scannen von Leeren Behälter vor der Tour deaktivieren"
            Case InternalId.AllowOverwritingData
                Return "Überschreiben von Daten erlauben"
            Case InternalId.DataImported
                Return "Wurden die Daten schon einmal übernommen?"
            Case InternalId.DataImportedDate
                Return "Wann wurden die Daten übernommen"
            Case InternalId.DeviceName
                Return "Name des Gerätes"
            Case InternalId.CompanyNr
                Return "Mandanten Nr."
            Case InternalId.NoReplaceTimelimitLow
                Return "Doppelscann innerhalb von in Milisekunden"
            Case InternalId.NoReplaceTimelimitHigh
                Return "Doppelscann innerhalb bis in Milisekunden"
            Case InternalId.ActivateLogFile
                Return "Logdatei aktivieren, wenn aktiv werden weitere Infos in die Logdatei geschrieben."
            Case InternalId.AllowDeleteScanId
                Return "Löschen gescannter ID's erlauben."
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Defaults are boxed as different types per id: Boolean for the flags, Integer for the numeric
    ''' ids, a Date literal for the import date, and String for the device name and any unlisted id.
    ''' A caller must cast to the type that matches the id.
    ''' </summary>
    Friend Function GetDefaultValue(internalId As InternalId) As Object
        Select Case internalId
            Case InternalId.DeactivateScanEmptyCont
                Return False
            Case InternalId.AllowOverwritingData
                Return False
            Case InternalId.DataImported
                Return False
            Case InternalId.DataImportedDate
                Return #1/1/1900#
            Case InternalId.DeviceName
                Return ""
            Case InternalId.CompanyNr
                Return 0
            Case InternalId.NoReplaceTimelimitLow
                Return 0
            Case InternalId.NoReplaceTimelimitHigh
                Return 0
            Case InternalId.ActivateLogFile
                Return False
            Case InternalId.AllowDeleteScanId
                Return False
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Takes the id as Integer, so an InternalId value or its number both work. A null collection
    ''' throws, and both an empty collection and no match return Nothing. AddNewSetting never checks
    ''' for duplicates, so several entries may share an id, and then the first in collection order
    ''' is returned.
    ''' </summary>
    Friend Function GetSetting(settings As ObservableCollection(Of Setting), internalId As Integer) As Setting
        If settings Is Nothing Then Throw New ArgumentNullException("settings")
        If settings.Count = 0 Then Return Nothing
        Return settings.Where(Function(itm) itm.InternalId = internalId).FirstOrDefault
    End Function
    ''' <summary>
    ''' Each overload appends without searching for an existing entry of the same id, so calling it
    ''' twice for one id leaves two settings; the Add raises CollectionChanged for any bound view.
    ''' </summary>
    Friend Function AddNewSetting(settings As ObservableCollection(Of Setting), internalId As InternalId, value As String) As Setting
        If settings Is Nothing Then Throw New ArgumentNullException("settings")
        Dim setting As Setting = CreateSetting(internalId, value)
        settings.Add(setting)
        Return setting
    End Function
    Friend Function AddNewSetting(settings As ObservableCollection(Of Setting), internalId As InternalId, value As Boolean) As Setting
        If settings Is Nothing Then Throw New ArgumentNullException("settings")
        Dim setting As Setting = CreateSetting(internalId, value)
        settings.Add(setting)
        Return setting
    End Function
    Friend Function AddNewSetting(settings As ObservableCollection(Of Setting), internalId As InternalId, value As Integer) As Setting
        If settings Is Nothing Then Throw New ArgumentNullException("settings")
        Dim setting As Setting = CreateSetting(internalId, value)
        settings.Add(setting)
        Return setting
    End Function
    Friend Function AddNewSetting(settings As ObservableCollection(Of Setting), internalId As InternalId, value As Date) As Setting
        If settings Is Nothing Then Throw New ArgumentNullException("settings")
        Dim setting As Setting = CreateSetting(internalId, value)
        settings.Add(setting)
        Return setting
    End Function

    ''' <summary>
    ''' The static type of value chooses the overload and so the stored SettingDataType: an Integer
    ''' 500 becomes Number with Value "500", and a Boolean True becomes Boolean with Value "True".
    ''' </summary>
    Private Function CreateSetting(internalId As InternalId, value As String) As Setting
        Return CreateSetting(internalId, value, SettingDataType.Text)
    End Function
    Private Function CreateSetting(internalId As InternalId, value As Boolean) As Setting
        Return CreateSetting(internalId, value, SettingDataType.Boolean)
    End Function
    Private Function CreateSetting(internalId As InternalId, value As Integer) As Setting
        Return CreateSetting(internalId, value, SettingDataType.Number)
    End Function
    Private Function CreateSetting(internalId As InternalId, value As Date) As Setting
        Return CreateSetting(internalId, value, SettingDataType.Date)
    End Function
    Private Function CreateSetting(internalId As InternalId, value As Object, dataType As SettingDataType) As Setting
        Dim desc As String = SettingsHelper.GetDescription(internalId)
        Dim strValue As String
        Select Case dataType
            Case SettingDataType.Date
                ' Dates use the invariant culture so the stored text does not change with the
                ' device's regional settings. Every other type uses its own ToString, so a Nothing
                ' string passed for a Text setting throws a NullReferenceException.
                strValue = CDate(value).ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo)
            Case Else
                strValue = value.ToString()
        End Select
        ' Every call creates a fresh Guid, so two settings for the same id still differ by Key;
        ' Name is the enum member name, for example "DeviceName".
        Return New Setting() With {
            .Key = System.Guid.NewGuid(),
            .InternalId = internalId,
            .Name = internalId.ToString(),
            .Value = strValue,
            .DataType = dataType,
            .Notes = desc
        }
    End Function
End Module
