' Exposes typed get and set routines for numbered system parameters held by an AppSettingsManager,
' and exports the parameter tree as a Markdown table file. Every accessor follows the same order:
' reject a null manager, confirm through IsExistsSysParam that the numeric code exists, then
' either read the raw Object from GetSysParamValue and convert it, or pass the value to
' SetSysParamValue. A code the manager does not know triggers a modal message box. After that,
' getters return a fallback of Nothing, -1 or False, and setters do nothing. The export walks
' modules recursively, builds the whole document in a StringBuilder, and writes it to disk in one
' step. Two path routines check directory existence for parameters configured as Path or File.
Imports System.IO
Imports System.Text
Imports Api.Common
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32

''' <summary>
''' As a Module, all members are shared and can be called unqualified. The four getters marked with
''' the Extension attribute can also be called with member syntax on an AppSettingsManager instance.
''' </summary>
Public Module AppSettingsHelper
#Region "System Params"
#Region "System Param 1 Debug Mode Level"
    ''' <summary>
    ''' Code 1, returned as text. The steps are a null guard, an existence check, a raw read, a
    ''' mapping of Nothing to Nothing, and then CStr. For example, a stored Integer 3 comes back as
    ''' "3".
    ''' </summary>
    Public Function GetDebugModeLevel(ByVal appSettingsMngr As AppSettingsManager) As String
        ' The null check runs before the existence check, so a missing manager always raises
        ' ArgumentNullException and never produces a message box.
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        ' The same code must appear in the setter and match the message key passed on the next
        ' line. If they differ, the code reads one parameter but reports another one as missing.
        Const MybSysParamInternCode As Integer = 1
        ' When the code is unknown, IsExistsSysParam has already shown a blocking message box by
        ' the time Nothing is returned. To the caller, this result looks the same as a parameter
        ' whose value is Nothing.
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam001NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        ' A Nothing value is passed through as Nothing and is not converted, so callers should
        ' test for Nothing and not for an empty string.
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The existence check runs first, so an unknown code writes nothing. The caller gets no
    ''' exception and no result; only the user sees the message box.
    ''' </summary>
    Public Sub SetDebugModeLevel(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 1
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam001NotFound)) Then Return
        ' No validation or conversion happens here. The value, including Nothing, goes to
        ' SetSysParamValue exactly as given, and that method decides what is stored.
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 2 DB-Version Value"
    ''' <summary>
    ''' Code 2, read as text through CStr. Any numeric comparison of the returned text is left to
    ''' the caller.
    ''' </summary>
    Public Function GetDBVersion(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 2
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam002NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The write for code 2 goes through the same existence gate as the read, so both report the
    ''' same message key when the code is absent.
    ''' </summary>
    Public Sub SetDBVersion(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 2
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam002NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 128 GoogleApiKey"
    ''' <summary>
    ''' Code 128. The message keys use the code padded to three digits, so code 128 maps to
    ''' SysParam128NotFound and code 14 maps to SysParam014NotFound. Keep this pairing when adding a
    ''' parameter.
    ''' </summary>
    Public Function GetGoogleApiKey(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 128
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam128NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The string is stored as given. An empty string is passed on and is not treated as "no value"
    ''' here.
    ''' </summary>
    Public Sub SetGoogleApiKey(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 128
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam128NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 152 default text font for printing Txt"
    ''' <summary>
    ''' Code 152, returned as raw text. Nothing here parses it into a font object, so an unparsable
    ''' value only shows up where the caller interprets it.
    ''' </summary>
    Public Function GetDefaultTxtRtfFont(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 152
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam152NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 152 unchanged. The only check is that the code exists.
    ''' </summary>
    Public Sub SetDefaultTxtRtfFont(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 152
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam152NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 153 default text font for printing Title"
    ''' <summary>
    ''' Code 153 follows the same pattern as code 152 but has its own message key, so a missing code
    ''' 153 is reported separately.
    ''' </summary>
    Public Function GetDefaultTitleRtfFont(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 153
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam153NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The setter for code 153 skips the write after the message box if the code is absent.
    ''' </summary>
    Public Sub SetDefaultTitleRtfFont(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 153
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam153NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 89 eMailSender"
    ''' <summary>
    ''' Code 89, a plain string read. A value that is not Nothing is converted with CStr and is not
    ''' checked for format.
    ''' </summary>
    Public Function GetEMailSenderAddress(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 89
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam089NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The text is stored as given. No address format check takes place here.
    ''' </summary>
    Public Sub SetEMailSenderAddress(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 89
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam089NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 91 eMailSenderHost"
    ''' <summary>
    ''' Code 91, returned as text. An unknown code or a Nothing value both yield Nothing.
    ''' </summary>
    Public Function GetEMailSenderHost(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 91
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam091NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores the value for code 91 without trimming or validation.
    ''' </summary>
    Public Sub SetEMailSenderHost(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 91
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam091NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 93 eMailSenderUser"
    ''' <summary>
    ''' Code 93, read through the same existence-then-convert sequence as the other string getters.
    ''' </summary>
    Public Function GetEMailSenderUser(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 93
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam093NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' The write for code 93 is skipped after the message box when the code does not exist.
    ''' </summary>
    Public Sub SetEMailSenderUser(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 93
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam093NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 94 eMailSenderPassword"
    ''' <summary>
    ''' Code 94. The value is returned exactly as GetSysParamValue delivers it, converted only by
    ''' CStr. No other transformation happens in this routine.
    ''' </summary>
    Public Function GetEMailSenderPassword(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 94
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam094NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Passes the text for code 94 straight to SetSysParamValue. Any handling of the stored form
    ''' happens there.
    ''' </summary>
    Public Sub SetEMailSenderPassword(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 94
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam094NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 103 eMailSenderPort"
    ''' <summary>
    ''' Integer getter pattern for code 103: -1 is returned for an unknown code, a Nothing value or
    ''' a non-numeric value. For example, "587" gives 587 and "abc" gives -1. CInt rounds halves to
    ''' even, so "24.5" gives 24 and "25.5" gives 26.
    ''' </summary>
    Public Function GetEMailSenderPort(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 103
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam103NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        ' OrElse short-circuits, so IsNumeric never receives Nothing. IsNumeric accepts text
        ' beyond Int32 range, such as "99999999999", and CInt then throws OverflowException
        ' instead of returning -1.
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' The Integer is boxed and passed on. Because -1 is the getter's fallback, storing -1 reads
    ''' back the same as a missing or non-numeric value.
    ''' </summary>
    Public Sub SetEMailSenderPort(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 103
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam103NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 150 ObjectDefTaxCodeVK"
    ''' <summary>
    ''' Code 150. The Extension attribute lets callers write
    ''' appSettingsMngr.GetObjectDefTaxCodeVK(). The matching setter below lacks the attribute and
    ''' can only be called in module form.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetObjectDefTaxCodeVK(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 150
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam150NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' A plain module routine, unlike its getter. Call it as SetObjectDefTaxCodeVK(mgr, value).
    ''' </summary>
    Public Sub SetObjectDefTaxCodeVK(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 150
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam150NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 151 ObjectDefTaxCodeEK"
    ''' <summary>
    ''' Code 151. Unlike the code 150 getter, it has no Extension attribute, so member-call syntax
    ''' is not available for it.
    ''' </summary>
    Public Function GetObjectDefTaxCodeEK(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 151
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam151NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 151 after the existence check. Nothing is done to the value.
    ''' </summary>
    Public Sub SetObjectDefTaxCodeEK(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 151
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam151NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 141 PartDefTaxCodeVK"
    ''' <summary>
    ''' Code 141, also marked as an extension, so it can be called on the manager instance. It
    ''' otherwise behaves exactly like the other string getters.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPartDefTaxCodeVK(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 141
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam141NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores code 141. This setter has no extension form.
    ''' </summary>
    Public Sub SetPartDefTaxCodeVK(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 141
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam141NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 142 PartDefTaxCodeEK"
    ''' <summary>
    ''' Code 142 is the third extension getter in this tax-code group. Null and missing cases both
    ''' resolve to Nothing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetPartDefTaxCodeEK(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 142
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam142NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 142 through SetSysParamValue after confirming the code exists.
    ''' </summary>
    Public Sub SetPartDefTaxCodeEK(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 142
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam142NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 14 PriceCodeArticle"
    ''' <summary>
    ''' Code 14, string result. The message key is padded to SysParam014NotFound.
    ''' </summary>
    Public Function GetPriceCodeArticle(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 14
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam014NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores code 14 as given.
    ''' </summary>
    Public Sub SetPriceCodeArticle(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 14
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam014NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 15 PriceCodeObjectItem"
    ''' <summary>
    ''' Code 15, string result with Nothing as the fallback.
    ''' </summary>
    Public Function GetPriceCodeObjectItem(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 15
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam015NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 15 after the existence check.
    ''' </summary>
    Public Sub SetPriceCodeObjectItem(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 15
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam015NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 16 PriceCodeWasteType"
    ''' <summary>
    ''' Code 16. The message key is SysParam016NotFound.
    ''' </summary>
    Public Function GetPriceCodeWasteType(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 16
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam016NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores code 16. An unknown code shows the message and skips the write.
    ''' </summary>
    Public Sub SetPriceCodeWasteType(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 16
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam016NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 149 PriceCodeObjectType"
    ''' <summary>
    ''' Code 149, string result.
    ''' </summary>
    Public Function GetPriceCodeObjectType(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 149
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam149NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 149 unchanged.
    ''' </summary>
    Public Sub SetPriceCodeObjectType(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 149
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam149NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 137 MobileMonitorRootDir"
    ''' <summary>
    ''' Code 137. The returned text is not checked here as an existing directory.
    ''' IsSysParamPathValidMsg performs that check by code, for parameters configured as Path or
    ''' File.
    ''' </summary>
    Public Function GetMobileMonitorRootDir(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 137
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam137NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores the directory text for code 137 without checking that it exists.
    ''' </summary>
    Public Sub SetMobileMonitorRootDir(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 137
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam137NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 159 NumberOfLastDaysCleaningData (Clean-DB)"
    ''' <summary>
    ''' Code 159, an Integer. A stored 0 returns 0, which is distinct from the -1 fallback. Callers
    ''' that treat -1 as "not configured" must not treat 0 the same way.
    ''' </summary>
    Public Function GetNumberOfLastDaysCleaningData(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 159
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam159NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Any Integer is accepted, including negative values. No range check happens before
    ''' SetSysParamValue.
    ''' </summary>
    Public Sub SetNumberOfLastDaysCleaningData(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 159
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam159NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 17 NumberOfLastDaysWasteData (Ladevorgänge)"
    ''' <summary>
    ''' Code 17, an Integer using the same IsNumeric guard. For example, "7" gives 7 and an empty
    ''' string gives -1.
    ''' </summary>
    Public Function GetNumberOfLastDaysWasteData(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 17
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam017NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Writes code 17 as a boxed Integer.
    ''' </summary>
    Public Sub SetNumberOfLastDaysWasteData(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 17
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam017NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 20 DisplayUnreadDataFirstWasteData"
    ''' <summary>
    ''' Boolean getter pattern for code 20: False for an unknown code or a Nothing value. Otherwise
    ''' CBool applies VB conversion: True and False text convert, numeric text like "0" gives False
    ''' and "1" gives True, and other text such as "yes" throws InvalidCastException.
    ''' </summary>
    Public Function GetDisplayUnreadDataFirstWasteData(ByVal appSettingsMngr As AppSettingsManager) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 20
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam020NotFound)) Then Return False
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        ' Unlike the Integer getters, there is no pre-check of convertibility, so a non-Boolean,
        ' non-numeric value raises an exception instead of returning the fallback.
        If (objValue Is Nothing) Then Return False
        Return CBool(objValue)
    End Function

    ''' <summary>
    ''' The Boolean is boxed and passed on. A stored False reads back the same as a missing code.
    ''' </summary>
    Public Sub SetDisplayUnreadDataFirstWasteData(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Boolean)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 20
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam020NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 21 TransferUnknownContainersToDB (Ladevorgänge)"
    ''' <summary>
    ''' Code 21, a Boolean read with False as the fallback.
    ''' </summary>
    Public Function GetTransferUnknownContainersToDB(ByVal appSettingsMngr As AppSettingsManager) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 21
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam021NotFound)) Then Return False
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return False
        Return CBool(objValue)
    End Function

    ''' <summary>
    ''' Writes code 21 after the existence check.
    ''' </summary>
    Public Sub SetTransferUnknownContainersToDB(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Boolean)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 21
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam021NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 24 TimeLimitForDoubleWeighingsInMinutes (Ladevorgänge)"
    ''' <summary>
    ''' Code 24, an Integer. A stored "30" returns 30, while Nothing or non-numeric text returns -1.
    ''' </summary>
    Public Function GetTimeLimitForDoubleWeighingsInMinutes(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 24
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam024NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Stores the Integer for code 24 with no range check.
    ''' </summary>
    Public Sub SetTimeLimitForDoubleWeighingsInMinutes(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 24
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam024NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 25 ConsiderZeroWeightAsEmptying (Ladevorgänge)"
    ''' <summary>
    ''' Code 25, a Boolean converted by CBool.
    ''' </summary>
    Public Function GetConsiderZeroWeightAsEmptying(ByVal appSettingsMngr As AppSettingsManager) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 25
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam025NotFound)) Then Return False
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return False
        Return CBool(objValue)
    End Function

    ''' <summary>
    ''' Writes code 25 as a boxed Boolean.
    ''' </summary>
    Public Sub SetConsiderZeroWeightAsEmptying(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Boolean)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 25
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam025NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 28 WarningMaxWeight"
    ''' <summary>
    ''' Code 28, an Integer. Fractional text is rounded by CInt, so "12.7" gives 13.
    ''' </summary>
    Public Function GetWarningMaxWeight(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 28
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam028NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Stores code 28 unchanged.
    ''' </summary>
    Public Sub SetWarningMaxWeight(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 28
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam028NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 158 SkipZeroWasteData (Ladevorgänge)"
    ''' <summary>
    ''' Code 158, a Boolean. Both an unknown code and a Nothing value give False.
    ''' </summary>
    Public Function GetSkipZeroWasteData(ByVal appSettingsMngr As AppSettingsManager) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 158
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam158NotFound)) Then Return False
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return False
        Return CBool(objValue)
    End Function

    ''' <summary>
    ''' Writes code 158 after the existence check.
    ''' </summary>
    Public Sub SetSkipZeroWasteData(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Boolean)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 158
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam158NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 29 PathToTargoFiles (Ladevorgänge)"
    ''' <summary>
    ''' Code 29, path text returned as stored. Existence on disk is not checked here.
    ''' </summary>
    Public Function GetPathToTargoFiles(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 29
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam029NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores the path text for code 29 without normalisation.
    ''' </summary>
    Public Sub SetPathToTargoFiles(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 29
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam029NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 30 NameForReadTargoFile (Ladevorgänge)"
    ''' <summary>
    ''' Code 30, file name text with Nothing as the fallback.
    ''' </summary>
    Public Function GetNameForReadTargoFile(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 30
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam030NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Writes code 30 unchanged.
    ''' </summary>
    Public Sub SetNameForReadTargoFile(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 30
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam030NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 34 FolderPath4LogFiles (Ladevorgänge)"
    ''' <summary>
    ''' Code 34, folder text. The directory is not probed here.
    ''' </summary>
    Public Function GetFolderPath4LogFiles(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 34
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam034NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores the folder text for code 34.
    ''' </summary>
    Public Sub SetFolderPath4LogFiles(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 34
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam034NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 76 CreateCopyOfFilePerImport (Ladevorgänge)"
    ''' <summary>
    ''' Code 76, a Boolean converted by CBool.
    ''' </summary>
    Public Function GetCreateCopyOfFilePerImport(ByVal appSettingsMngr As AppSettingsManager) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 76
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam076NotFound)) Then Return False
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return False
        Return CBool(objValue)
    End Function

    ''' <summary>
    ''' Writes code 76 as a boxed Boolean.
    ''' </summary>
    Public Sub SetCreateCopyOfFilePerImport(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Boolean)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 76
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam076NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 77 FolderPath4FileCopies (Ladevorgänge)"
    ''' <summary>
    ''' Code 77, folder text returned through CStr.
    ''' </summary>
    Public Function GetFolderPath4FileCopies(ByVal appSettingsMngr As AppSettingsManager) As String
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 77
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam077NotFound)) Then Return Nothing
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If (objValue Is Nothing) Then Return Nothing
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Stores the folder text for code 77 after the existence check.
    ''' </summary>
    Public Sub SetFolderPath4FileCopies(ByVal appSettingsMngr As AppSettingsManager, ByVal value As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 77
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam077NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 148 Number of last days WD (Ladevorgänge)"
    ''' <summary>
    ''' Code 148, an Integer getter marked as an extension, so mgr.GetNumberOfLastDaysWD() is valid.
    ''' Fallback values are -1, as in the other Integer getters.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetNumberOfLastDaysWD(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 148
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam148NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' A module-form setter only. It has no Extension attribute, unlike its getter.
    ''' </summary>
    Public Sub SetNumberOfLastDaysWD(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 148
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam148NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 147 Number of last days (Ladevorgänge)"
    ''' <summary>
    ''' Code 147, an Integer with the -1 fallback. It is a different code from 148 above, with its
    ''' own message key.
    ''' </summary>
    Public Function GetNumberOfLastDays(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 147
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam147NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Writes code 147 as a boxed Integer.
    ''' </summary>
    Public Sub SetNumberOfLastDays(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 147
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam147NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 138 LastInvoiceRunNr (RunNr für Umräumen am Folgetag)"
    ''' <summary>
    ''' Code 138, an Integer. Each call consults the manager independently, so a read followed by a
    ''' later SetLastInvoiceRunNr is two separate steps, each with its own existence check.
    ''' </summary>
    Public Function GetLastInvoiceRunNr(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 138
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam138NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Stores code 138. A caller that increments must pass the new number, because nothing is
    ''' computed here.
    ''' </summary>
    Public Sub SetLastInvoiceRunNr(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 138
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam138NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 154 DocNrRepetitionPeriod (Einstellung anzahl duplikate von Belegnr für Ausgang)"
    ''' <summary>
    ''' Code 154, an Integer. For example, a stored "3" returns 3.
    ''' </summary>
    Public Function GetDocNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 154
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam154NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Writes code 154 with no range check.
    ''' </summary>
    Public Sub SetDocNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 154
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam154NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 155 InvNrRepetitionPeriod (Einstellung anzahl duplikate von Rechnungsnr für Abrechnung)"
    ''' <summary>
    ''' Code 155, using the same Integer pattern and -1 fallback.
    ''' </summary>
    Public Function GetInvNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 155
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam155NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Stores code 155 as a boxed Integer.
    ''' </summary>
    Public Sub SetInvNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 155
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam155NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 157 AccNrRepetitionPeriod (Einstellung anzahl duplikate von Buchungsnr für Abrechnung)"
    ''' <summary>
    ''' Code 157, an Integer with the -1 fallback.
    ''' </summary>
    Public Function GetAccNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 157
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam157NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Writes code 157 after the existence check.
    ''' </summary>
    Public Sub SetAccNrRepetitionPeriod(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 157
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam157NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region

#Region "System Param 156 CustomerTypeNbr (FilterCustomerType for Ausgangslist) = ID based on new tableatus_UserObjectType"
    ''' <summary>
    ''' Code 156, an Integer. -1 means the code is missing or its value is not numeric.
    ''' </summary>
    Public Function GetCustomerTypeNbr(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 156
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam156NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Stores code 156 unchanged.
    ''' </summary>
    Public Sub SetCustomerTypeNbr(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 156
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam156NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region 'number fo days to check skipped Wastes

#Region "System Param 160 NumberOfDaysToCheckSkipped"
    ''' <summary>
    ''' Code 160, an Integer. A non-numeric stored text gives -1 and does not raise an error.
    ''' </summary>
    Public Function GetNumberOfDaysToCheckSkipped(ByVal appSettingsMngr As AppSettingsManager) As Integer
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 160
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam160NotFound)) Then Return -1
        Dim objValue As Object = appSettingsMngr.GetSysParamValue(MybSysParamInternCode)
        If ((objValue Is Nothing) OrElse (Not IsNumeric(objValue))) Then Return -1
        Return CInt(objValue)
    End Function

    ''' <summary>
    ''' Writes code 160 after the existence check.
    ''' </summary>
    Public Sub SetNumberOfDaysToCheckSkipped(ByVal appSettingsMngr As AppSettingsManager, ByVal value As Integer)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Const MybSysParamInternCode As Integer = 160
        If (Not IsExistsSysParam(appSettingsMngr, MybSysParamInternCode, AppSettingsStrings.SysParam160NotFound)) Then Return
        appSettingsMngr.SetSysParamValue(MybSysParamInternCode, value)
    End Sub
#End Region
#End Region

#Region "Export"

#Region "Export to markdown (*.md)"
    ''' <summary>
    ''' Writes a Markdown document with a header line followed by one table per module that has used
    ''' parameters. Existing content at destFilePath is replaced.
    ''' </summary>
    Public Sub ExportToMarkdown(ByVal appSettingsMngr As AppSettingsManager, ByVal destFilePath As String)
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        ' A blank or whitespace-only path ends the call silently, and no file is created.
        If (String.IsNullOrWhiteSpace(destFilePath)) Then Return
        ' All text is built in memory first, so the file is opened only after the tree walk
        ' finishes. An exception while formatting leaves any existing file untouched.
        Dim strB As New StringBuilder
        strB.AppendLine(AppSettingsStrings.ExpMdHeader)
        With appSettingsMngr
            ' Top-level modules are sorted by ModuleNbr and then by ModulName. Passing True
            ' restricts the output to parameters with IsUsed set and selects the matching table
            ' layout.
            CreateSysParamTree(.RootSystemModules.OrderBy(Function(itm) itm.ModuleNbr).ThenBy(Function(itm) itm.ModulName).ToList, strB, True)
        End With
        ' The append argument False truncates an existing file. This StreamWriter constructor
        ' writes UTF-8 without a byte order mark, and the Using block flushes and closes it.
        Using sWriter As StreamWriter = New StreamWriter(destFilePath, False)
            sWriter.Write(strB.ToString())
        End Using
    End Sub

    ''' <summary>
    ''' Depth-first walk: each module's table is emitted first, then its child modules are handled
    ''' in the same way. strB is only appended to and is never replaced.
    ''' </summary>
    Private Sub CreateSysParamTree(ByVal modulList As List(Of SystemModule), ByRef strB As StringBuilder, ByVal onlyIsUsed As Boolean)
        ' An empty list stops the recursion, so leaf modules with no SystemModules end the
        ' descent.
        If (modulList.Count <= 0) Then Return
        For Each _mDt As SystemModule In modulList
            Dim sysParamList As List(Of SystemParameter)
            ' With onlyIsUsed set, unused parameters are dropped before sorting. Either way, rows
            ' follow ascending InternalCode.
            If onlyIsUsed Then
                sysParamList = _mDt.SystemParameters.Where(Function(itm) itm.IsUsed).OrderBy(Function(itm) itm.InternalCode).ToList
            Else
                sysParamList = _mDt.SystemParameters.OrderBy(Function(itm) itm.InternalCode).ToList
            End If
            ' A module with no rows after filtering gets no heading. Its children are still
            ' visited by the recursive call below, so a sub-module can appear without its parent's
            ' heading.
            If (sysParamList.Count > 0) Then
                strB.AppendLine()
                ' The heading format depends only on whether ParentModule is set. A module with no
                ' parent uses the main format and all others use the sub format, whatever their
                ' depth.
                If (_mDt.ParentModule Is Nothing) Then
                    strB.AppendLine(String.Format(AppSettingsStrings.ExpMdModulInfoMain, _mDt.ToString))
                Else
                    strB.AppendLine(String.Format(AppSettingsStrings.ExpMdModulInfoSub, _mDt.ToString))
                End If
                strB.AppendLine()
                ' The header must match the row layout chosen below. The used-only header goes
                ' with rows whose second column is InternalFuncName, and the other header goes
                ' with an IsUsed marker in that column.
                If onlyIsUsed Then
                    strB.AppendLine(AppSettingsStrings.ExpMdTableHeaderIsUsed)
                Else
                    strB.AppendLine(AppSettingsStrings.ExpMdTableHeader)
                End If
                For Each sysp As SystemParameter In sysParamList
                    If onlyIsUsed Then
                        ' The description is trimmed, and each remaining line feed becomes "<br/>"
                        ' while carriage returns are removed, so a line break keeps the Markdown
                        ' row on a single line. For example, "a" CR LF "b" becomes "a<br/>b".
                        strB.AppendLine(String.Format(AppSettingsStrings.ExpMdTableRow, sysp.InternalCode, sysp.InternalFuncName, sysp.DisplayText, GetDefValue(sysp), sysp.Desc.Trim.Trim(Chr(10), Chr(13)).Replace(Chr(10).ToString, "<br/>").Replace(Chr(13).ToString, "")))
                    Else
                        ' The second column here is the IsUsed marker from IsChecked. The other
                        ' columns and the description cleanup are the same as in the used-only
                        ' row.
                        strB.AppendLine(String.Format(AppSettingsStrings.ExpMdTableRow, sysp.InternalCode, IsChecked(sysp.IsUsed), sysp.DisplayText, GetDefValue(sysp), sysp.Desc.Trim.Trim(Chr(10), Chr(13)).Replace(Chr(10).ToString, "<br/>").Replace(Chr(13).ToString, "")))
                    End If
                Next sysp
            End If
            ' Children are sorted the same way as the top level. For modules 1 (with child 1a) and
            ' 2, the output order is 1, 1a, 2.
            CreateSysParamTree(_mDt.SystemModules.OrderBy(Function(itm) itm.ModuleNbr).ThenBy(Function(itm) itm.ModulName).ToList, strB, onlyIsUsed)
        Next _mDt
    End Sub

    ''' <summary>
    ''' Returns one of two HTML numeric character references, the first for True and the second for
    ''' False. Markdown renderers display these as marker symbols in table cells.
    ''' </summary>
    Private Function IsChecked(ByVal value As Boolean) As String
        Return If(value, "&#9745;", "&#9744;")
    End Function

    ''' <summary>
    ''' Picks the text shown in the default column. A null parameter gives an empty string, so a row
    ''' never receives Nothing from this function.
    ''' </summary>
    Private Function GetDefValue(ByVal sysp As SystemParameter) As String
        If sysp Is Nothing Then Return ""
        ' The dialog type is checked before the value type, so a Path, File, Color or Printer
        ' parameter never takes the Boolean branch.
        Select Case sysp.DialogType
            Case DialogType.Path, DialogType.File
                Return sysp.DefaultValue
            Case DialogType.Color
                ' Color defaults come from the preview brush's Color and are rendered through its
                ' ToString.
                Return sysp.DefColorPreviewBrush.Color.ToString
            Case DialogType.Printer
                Return sysp.DefPrinterName
        End Select
        ' For Boolean parameters, DefValue is converted with CBool and shown as a marker. A
        ' DefValue that CBool cannot convert raises InvalidCastException during the export.
        If (sysp.ValueType = SystemParameter.ValueTypes.Bool) Then
            Return IsChecked(CBool(sysp.DefValue))
        End If
        ' All remaining types fall back to the DefaultValue text.
        Return sysp.DefaultValue
    End Function
#End Region

#End Region

    ''' <summary>
    ''' The gate used by every accessor. It returns True when GetSysParam finds the code. Otherwise
    ''' it shows a message and returns False, so callers can skip their read or write.
    ''' </summary>
    Private Function IsExistsSysParam(ByVal appSettingsMngr As AppSettingsManager, ByVal internalCode As Integer, Optional ByVal errMsgWhenNotExists As String = "") As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        If (appSettingsMngr.GetSysParam(internalCode) Is Nothing) Then
            ' A blank or whitespace message, including the optional default "", is replaced with
            ' MsgSysParamNotFound formatted with the code. For example, code 999 with no message
            ' yields the generic text containing 999.
            If (String.IsNullOrWhiteSpace(errMsgWhenNotExists)) Then errMsgWhenNotExists = String.Format(AppSettingsStrings.MsgSysParamNotFound, internalCode)
            ' MsgBox is modal, so the calling accessor blocks until the user dismisses it. The
            ' accessors therefore need a context where a message box can be shown.
            MsgBox(errMsgWhenNotExists, MsgBoxStyle.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns True only for a Path or File parameter whose Path passes IsSysParamPathValid. In
    ''' every other case where the code and value exist, it shows an explanatory message and returns
    ''' False.
    ''' </summary>
    Public Function IsSysParamPathValidMsg(ByVal appSettingsMngr As AppSettingsManager, ByVal internalCode As Integer) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Dim sysp As SystemParameter = appSettingsMngr.GetSysParam(internalCode)
        ' An unknown code or a Nothing value returns False silently, with no message box, which
        ' differs from the accessors' existence check.
        If sysp Is Nothing Then Return False
        If appSettingsMngr.GetSysParamValue(internalCode) Is Nothing Then Return False
        ' The title combines SysParamSetting with the parameter's info text and two line breaks,
        ' so every message names the parameter it concerns.
        Dim mTitle As String = AppSettingsStrings.SysParamSetting & " " & sysp.GetInfoText(True) & vbCrLf & vbCrLf
        Dim mInfo As String
        Dim res As Boolean
        ' Only Path and File parameters are tested on disk. Every other dialog type is reported as
        ' not configured for a path.
        If (sysp.DialogType = DialogType.Path) OrElse (sysp.DialogType = DialogType.File) Then
            ' The same code and value checks are repeated inside IsSysParamPathValid, so they will
            ' hold at that point.
            If IsSysParamPathValid(appSettingsMngr, internalCode) Then
                mInfo = ""
                res = True
            Else
                ' A failed check is explained in one of two ways: an empty Path gets the
                ' empty-path message, and otherwise the message includes the Path that was not
                ' found.
                If String.IsNullOrWhiteSpace(sysp.Path) Then
                    mInfo = AppSettingsStrings.SysParamPathIsEmpty
                Else
                    mInfo = String.Format(AppSettingsStrings.SysParamPathNotFound, sysp.Path)
                End If
                res = False
            End If
        Else
            ' For a non-path parameter, the result is False and a message is shown. Callers cannot
            ' tell this case apart from a missing directory by the return value alone.
            mInfo = AppSettingsStrings.SysParamNotConfiguredForPath
            res = False
        End If
        ' A successful check leaves mInfo empty, so a valid path produces no message box.
        If (Not String.IsNullOrWhiteSpace(mInfo)) Then MsgBox(mTitle & mInfo, MsgBoxStyle.Exclamation)
        Return res
    End Function

    ''' <summary>
    ''' Returns True only when the directory behind the parameter's Path exists. An unknown code, a
    ''' Nothing value or a dialog type other than Path or File gives False.
    ''' </summary>
    Private Function IsSysParamPathValid(ByVal appSettingsMngr As AppSettingsManager, ByVal internalCode As Integer) As Boolean
        If (appSettingsMngr Is Nothing) Then Throw New ArgumentNullException("appSettingsMngr")
        Dim sysp As SystemParameter = appSettingsMngr.GetSysParam(internalCode)
        If sysp Is Nothing Then Return False
        If appSettingsMngr.GetSysParamValue(internalCode) Is Nothing Then Return False
        Select Case sysp.DialogType
            Case DialogType.Path
                If (String.IsNullOrWhiteSpace(sysp.Path)) Then Return False
                ' A relative Path is resolved against the process's current directory by
                ' Directory.Exists.
                Return IO.Directory.Exists(sysp.Path)
            Case DialogType.File
                If (String.IsNullOrWhiteSpace(sysp.Path)) Then Return False
                ' For File parameters, only the containing directory is tested, not the file
                ' itself. "C:\data\in.txt" passes if "C:\data" exists. A root such as "C:\" yields
                ' Nothing from GetDirectoryName, and Directory.Exists then returns False.
                Return IO.Directory.Exists(IO.Path.GetDirectoryName(sysp.Path))
        End Select
        ' Reached for every dialog type other than Path and File.
        Return False
    End Function

End Module
