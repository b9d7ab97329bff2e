' Reads the CarsPoolStrings resources of this assembly, found in the module's own namespace,
' through one shared ResourceManager, looking strings and values up in the current UI culture.
' Format fills a resource text's placeholders in the current culture after pulling any date
' arguments into the calendar's supported range.
Imports System.Globalization
Imports System.Resources

Module ResMngr

    'Erzeugen eines ResourceManager-Objekts, um auf die Ressourcen zugreifen zu können.
    Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".CarsPoolStrings", GetType(ResMngr).Assembly)

    Public ReadOnly Property Manager() As ResourceManager
        Get
            Manager = s_resMgr
        End Get
    End Property

    Public Function [Get](ByVal resourceName As String) As String
        [Get] = s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    Public Function GetInt(ByVal resourceName As String) As Integer
        ' CInt turns a resource returned as Nothing into 0, and GetBool likewise yields False.
        GetInt = CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function GetBool(ByVal resourceName As String) As Boolean
        GetBool = CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function Format(ByVal resourceName As String, ByVal ParamArray args() As Object) As String
        Dim str As String = [Get](resourceName)

        ' Without arguments the text comes back unformatted, braces and all.
        If (args Is Nothing OrElse args.Length = 0) Then
            Format = str
        Else
            ' Each DateTime argument outside the current calendar's range is replaced by the
            ' nearest bound and written back into args, so an array the caller passes directly is
            ' altered too.
            For i As Integer = 0 To args.Length - 1
                If TypeOf args(i) Is DateTime Then
                    Dim ldt As DateTime = CDate(args(i))
                    Dim Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
                    If ldt > Calendar.MaxSupportedDateTime Then
                        args(i) = Calendar.MaxSupportedDateTime
                    ElseIf ldt < Calendar.MinSupportedDateTime Then
                        args(i) = Calendar.MinSupportedDateTime
                    End If
                End If
            Next
            ' The text comes from the UI culture, but numbers and dates are formatted with
            ' CurrentCulture.
            Format = String.Format(CultureInfo.CurrentCulture, str, args)
        End If

    End Function

End Module
