' Reads the MobileSyncStrings resources of this module's namespace from its own assembly, always
' for the current UI culture. [Get] returns raw text, GetInt and GetBool convert the stored
' objects, and Format builds on [Get] before filling placeholders in the current culture.
Imports System.Globalization
Imports System.Resources

Friend Module ResMngr

    Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".MobileSyncStrings", GetType(ResMngr).Assembly)

    Public ReadOnly Property Manager() As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property

    Public Function [Get](ByVal resourceName As String) As String
        Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    Public Function GetInt(ByVal resourceName As String) As Integer
        ' A resource that is not found comes back as Nothing, which CInt turns into 0 and CBool in
        ' GetBool into False.
        Return CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function GetBool(ByVal resourceName As String) As Boolean
        Return CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function Format(ByVal resourceName As String, ByVal ParamArray args() As Object) As String
        Dim result As String
        Dim text As String = [Get](resourceName)
        ' Without arguments (Nothing or an empty array) formatting is skipped.
        If args Is Nothing OrElse args.Length = 0 Then
            result = text
        Else
            'keep dates within the range of the current calendar
            For i As Integer = 0 To args.Length - 1
                If TypeOf args(i) Is DateTime Then
                    Dim value As DateTime = CDate(args(i))
                    Dim cal As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
                    If value > cal.MaxSupportedDateTime Then
                        args(i) = cal.MaxSupportedDateTime
                    ElseIf value < cal.MinSupportedDateTime Then
                        args(i) = cal.MinSupportedDateTime
                    End If
                End If
            Next
            ' Lookup uses CurrentUICulture, but numbers and dates here are formatted with
            ' CurrentCulture.
            result = String.Format(CultureInfo.CurrentCulture, text, args)
        End If
        Return result
    End Function

End Module
