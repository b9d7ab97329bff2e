' Reads localized strings, integers and booleans from the assembly's BalanceStrings resources for
' the current UI culture. Format also fills a resource string with arguments, first clamping any
' Date argument into the range the current culture's calendar supports.
Option Explicit On
Option Infer Off

Imports System.Resources
Imports System.Globalization

Friend Module ResMngr

  ''' <summary>
  ''' The base name is the module's namespace plus ".BalanceStrings", so the resource file must be
  ''' embedded under that namespace.
  ''' </summary>
  Private s_resMgr As New Global.System.Resources.ResourceManager(GetType(ResMngr).Namespace & ".BalanceStrings", GetType(ResMngr).Assembly)

  Public ReadOnly Property Manager As Global.System.Resources.ResourceManager
    Get
      Return s_resMgr
    End Get
  End Property

  Public Function [Get](ByVal resourceName As String) As System.String
    Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
  End Function

  Public Function GetInt(ByVal resourceName As String) As Integer
    ' If the resource is missing, GetObject returns Nothing and CType yields 0 (False in GetBool)
    ' instead of failing.
    Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Integer)
  End Function

  Public Function GetBool(ByVal resourceName As String) As Boolean
    Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Boolean)
  End Function

  Public Function Format(ByVal resourceName As String, ByVal ParamArray args() As Object) As String
    Dim s As String = [Get](resourceName)

    ' With no arguments the text is returned as is, so braces in it are never parsed.
    If (args Is Nothing OrElse args.Length = 0) Then Return s

    'fix for dates - accept only calendar's chamber (bug - allow date like 28/05/0021 for Hungarian)
    For i As Integer = 0 To args.Length - 1
      If TypeOf args(i) Is Date Then
        Dim dtTime As Date = CType(args(i), Date)
        ' This calendar comes from the current culture, which is also the culture used to format
        ' the text at the end.
        Dim currentCalendar As Calendar = System.Globalization.DateTimeFormatInfo.CurrentInfo.Calendar
        If dtTime > currentCalendar.MaxSupportedDateTime Then
          ' This writes into the args array itself, so a caller that passed an explicit array sees
          ' the clamped value.
          args(i) = currentCalendar.MaxSupportedDateTime
        ElseIf dtTime < currentCalendar.MinSupportedDateTime Then
          args(i) = currentCalendar.MinSupportedDateTime
        End If
      End If
    Next

    Return String.Format(CultureInfo.CurrentCulture, s, args)
  End Function

End Module
