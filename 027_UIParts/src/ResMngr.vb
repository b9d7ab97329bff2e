Imports System.Globalization
Imports System.Resources

''' <summary>
''' Provides access to RES files for resource management
''' </summary>
Friend Module ResMngr
  ''' <summary>
  ''' The base name is this module's namespace plus ".PartsStrings", so moving the module to another
  ''' namespace breaks every lookup.
  ''' </summary>
  Private s_resMgr As New ResourceManager(GetType(ResMngr).Namespace + ".PartsStrings", GetType(ResMngr).Assembly)


  Public ReadOnly Property Manager() As ResourceManager
    Get
      Return s_resMgr
    End Get
  End Property
  ''' <summary>
  ''' Gets a string from the RES file with the specified name
  ''' </summary>
  ''' <param name="resourceName">Resource name</param>
  ''' <returns>String from the RES file or Nothing if does not exist</returns>
  Public Function [Get](ByVal resourceName As String) As String
    ' Uses CurrentUICulture and ignores any PartsStrings.Culture override.
    Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
  End Function

  ''' <summary>
  ''' Gets an integer from the RES file with the specified name
  ''' </summary>
  ''' <param name="resourceName">Resource name</param>
  ''' <returns>Integer from the RES file or Nothing if does not exist</returns>
  Public Function GetInt(ByVal resourceName As String) As Integer
    ' A missing name gives 0, not Nothing.
    Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Integer)
  End Function

  ''' <summary>
  ''' Gets a boolean value from the RES file with the specified name
  ''' </summary>
  ''' <param name="resourceName">Resource name</param>
  ''' <returns>Boolean from the RES file or Nothing if does not exist</returns>
  Public Function GetBool(ByVal resourceName As String) As Boolean
    ' A missing name gives False.
    Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Boolean)
  End Function

  ''' <summary>
  ''' Retrieves formatted string from the RES file using placeholders
  ''' </summary>
  ''' <param name="resourceName">Resource name</param>
  ''' <param name="args">Additional arguments</param>
  Public Function Format(ByVal resourceName As String, ByVal ParamArray args As Object()) As String
    Dim sourceText As String = [Get](resourceName)
    ' Without arguments (Nothing or an empty array) the text is returned unformatted.
    If args Is Nothing OrElse args.Length = 0 Then
      Return sourceText
    Else
      ' Clamping writes back into args, so an array passed by the caller is changed.
      For i As Integer = 0 To args.Length - 1
        ' Make sure dates fall inside the range of supported DateTime values on both 32-bit and 64-bit systems.
        If TypeOf (args(i)) Is Date Then
          Dim argDate As Date = CType(args(i), Date)
          Dim cal As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
          If argDate > cal.MaxSupportedDateTime Then
            args(i) = cal.MaxSupportedDateTime
          ElseIf argDate < cal.MinSupportedDateTime Then
            args(i) = cal.MinSupportedDateTime
          End If
        End If
      Next
      ' Text uses the UI culture but numbers and dates use CurrentCulture. A missing resource
      ' throws ArgumentNullException here.
      Return String.Format(CultureInfo.CurrentCulture, sourceText, args)
    End If
  End Function

End Module
