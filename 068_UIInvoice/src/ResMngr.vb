' Reads localized strings and values from the InvoiceStrings resources in this module's own
' namespace and assembly, always looking them up for the current UI culture. Format fills
' placeholders using the current culture after clamping date arguments to the current calendar's
' supported range.
Imports System.Globalization
Imports System.Resources

Friend Module ResMngr

    Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".InvoiceStrings", GetType(ResMngr).Assembly)

    Public ReadOnly Property Manager As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property

    Public Function [Get](resourceName As String) As String
        Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    Public Function GetInt(resourceName As String) As Integer
        ' A missing resource comes back as Nothing, which CInt turns into 0 (and CBool below into
        ' False).
        Return CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function GetBool(resourceName As String) As Boolean
        Return CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function Format(resourceName As String, ParamArray args As Object()) As String
        Dim result As String
        Dim text As String = [Get](resourceName)
        ' Without arguments formatting is skipped, so the text comes back with its braces
        ' untouched.
        If args Is Nothing OrElse args.Length = 0 Then
            result = text
        Else
            ' Dates outside the calendar's range would make formatting throw, so they are replaced
            ' in place; a caller that passed its own array sees the clamped values.
            For i As Integer = 0 To args.Length - 1
                If TypeOf args(i) Is Date Then
                    Dim value As Date = CDate(args(i))
                    Dim cal As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
                    If value > cal.MaxSupportedDateTime Then
                        args(i) = cal.MaxSupportedDateTime
                    ElseIf value < cal.MinSupportedDateTime Then
                        args(i) = cal.MinSupportedDateTime
                    End If
                End If
            Next
            ' Lookup uses the UI culture but number and date formatting uses CurrentCulture, which
            ' can differ.
            result = String.Format(CultureInfo.CurrentCulture, text, args)
        End If
        Return result
    End Function

End Module
