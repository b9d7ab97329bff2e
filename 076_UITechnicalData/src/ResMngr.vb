' Reads strings, integers and booleans from this assembly's TechnicalDataStrings resources for the
' current UI culture, and formats strings with date arguments clamped to the current calendar's
' supported range.
Imports System.Globalization
Imports System.Resources

Module ResMngr

  ''' <summary>
  ''' The base name is the module's namespace plus TechnicalDataStrings, so the resources must be
  ''' embedded under that namespace.
  ''' </summary>
  Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".TechnicalDataStrings", GetType(ResMngr).Assembly)

  Public ReadOnly Property Manager As ResourceManager
    Get
      Return s_resMgr
    End Get
  End Property

  Public Function [Get](resourceName As String) As String
    Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
  End Function

  Public Function GetInt(resourceName As String) As Integer
    Return CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
  End Function

  Public Function GetBool(resourceName As String) As Boolean
    Return CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
  End Function

  Public Function Format(resourceName As String, ParamArray args As Object()) As String
    Dim result As String
    Dim text As String = [Get](resourceName)
    If args Is Nothing OrElse args.Length = 0 Then
      result = text
    Else
      For i As Integer = 0 To args.Length - 1
        If TypeOf args(i) Is Date Then
          Dim value As Date = CDate(args(i))
          Dim cal As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
          ' Dates outside the current calendar's range are replaced by its nearest bound before
          ' formatting, writing directly into the caller's args array.
          If Date.Compare(value, cal.MaxSupportedDateTime) > 0 Then
            args(i) = cal.MaxSupportedDateTime
          ElseIf Date.Compare(value, cal.MinSupportedDateTime) < 0 Then
            args(i) = cal.MinSupportedDateTime
          End If
        End If
      Next
      result = String.Format(CultureInfo.CurrentCulture, text, args)
    End If
    Return result
  End Function

End Module
