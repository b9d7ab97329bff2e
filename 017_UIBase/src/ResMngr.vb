' Reads localized strings and values from the BaseStrings resources in the module's own namespace
' and assembly under the current UI culture, and formats strings with arguments under the current
' culture.
Imports System.Globalization
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Provides strongly typed access of resource load
''' </summary>
Friend Module ResMngr
	Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".BaseStrings", GetType(ResMngr).Assembly)

	Public ReadOnly Property Manager As ResourceManager
		Get
			Return s_resMgr
		End Get
	End Property

	Public Function [Get](resourceName As String) As String
		Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
	End Function

	Public Function GetInt(resourceName As String) As Integer
		' GetObject returns Nothing for a missing name, which converts to 0 here and to False in
		' GetBool.
		Return s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture)
	End Function

	Public Function GetBool(resourceName As String) As Boolean
		Return s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture)
	End Function

	Public Function Format(resourceName As String, ParamArray args() As Object) As String
		Dim tmp As String = [Get](resourceName)
		' Without args the resource text is returned as is, without formatting.
		If args Is Nothing OrElse args.Length = 0 Then
			Return tmp
		End If

		For i As Integer = 0 To args.Length - 1
			If TypeOf args(i) Is Date Then
				Dim dtVal As Date = args(i)
				Dim cal As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar

				' A date outside the current calendar's supported range would make formatting
				' throw, so it is clamped to the nearest limit and written back into the caller's
				' argument array.
				If dtVal > cal.MaxSupportedDateTime Then
					args(i) = cal.MaxSupportedDateTime
				ElseIf dtVal < cal.MinSupportedDateTime Then
					args(i) = cal.MinSupportedDateTime
				End If
			End If
		Next

		Return String.Format(CultureInfo.CurrentCulture, tmp, args)
	End Function

End Module
