' Looks up address texts and values for the current UI culture through one shared ResourceManager.
' Format fetches a text, moves DateTime arguments into the current calendar's supported range and
' then fills the placeholders with String.Format.
Imports System
Imports System.Globalization
Imports System.Resources

Friend Module ResMngr
    ''' <summary>
    ''' The base name is this module's namespace plus .AddressStrings, so it reaches the same
    ''' resources as AddressStrings.ResourceManager only when that namespace is UI.Address.
    ''' </summary>
    Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".AddressStrings", GetType(ResMngr).Assembly)

    Public ReadOnly Property Manager() As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property
    Public Function [Get](ByVal resourceName As String) As String
        Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    Public Function GetInt(ByVal resourceName As String) As Integer
        ' A missing key makes GetObject return Nothing, which CInt turns into 0; CBool below
        ' likewise gives False.
        Return CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function GetBool(ByVal resourceName As String) As Boolean
        Return CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    Public Function Format(ByVal resourceName As String, ByVal ParamArray args() As Object) As String
        Dim str As String = [Get](resourceName)

        If args Is Nothing OrElse args.Length = 0 Then
            Return str
        End If

        ' Formatting a date outside the current calendar's range fails, so such dates are replaced
        ' in place, which also changes an array the caller passed directly.
        For i As Integer = 0 To args.Length - 1
            If TypeOf args(i) Is DateTime Then
                Dim date0 As DateTime = CDate(args(i))
                Dim calendar As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar

                If date0 > calendar.MaxSupportedDateTime Then
                    args(i) = calendar.MaxSupportedDateTime
                ElseIf date0 < calendar.MinSupportedDateTime Then
                    args(i) = calendar.MinSupportedDateTime
                End If
            End If
        Next i

        Return String.Format(CultureInfo.CurrentCulture, str, args)
    End Function
End Module
