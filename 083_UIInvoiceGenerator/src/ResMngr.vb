Imports System.Globalization
Imports System.Reflection
Imports System.Resources

''' <summary>
''' Convenience class to get access to the resourcesof the project
''' in the default language.
''' </summary>
Friend Module ResMngr
    ''' <summary>
    ''' The base name must equal the embedded resource name, namespace plus InvoiceGeneratorStrings,
    ''' or every lookup fails.
    ''' </summary>
    Dim s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".InvoiceGeneratorStrings", GetType(ResMngr).Assembly)

    ''' <summary>
    ''' Returns the Manager used to access the resources.
    ''' </summary>
    Public ReadOnly Property Manager As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property

    ''' <overloads>
    ''' Gets the value of the specified resource string.
    ''' </overloads>
    ''' <summary>
    ''' Retrieves a string from the current resources.
    ''' </summary>
    ''' <param name="resourceName">The key with which the value is to be retrieved.</param>
    Public Function [Get](resourceName As String) As String
        Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    ''' <summary>
    ''' A missing resource gives Nothing, which CType turns into 0; GetBool likewise yields False.
    ''' </summary>
    Public Function GetInt(resourceName As String) As Integer
        Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Integer)
    End Function

    Public Function GetBool(resourceName As String) As Boolean
        Return CType(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture), Boolean)
    End Function

    ''' <overloads> 
    ''' Gets the string of the specified resource and formats it using string.Format with the specified parameters
    ''' </overloads> 
    ''' <summary>
    ''' Retrieves a string from the current resources and formats it using string.Format with the specified parameters.
    ''' </summary>
    ''' <param name="resourceName">The key of the string to be retrieved</param>
    ''' <param name="args">The parameters to use in string.Format</param>
    Public Function Format(resourceName As String, ParamArray args() As Object) As String
        Dim res = [Get](resourceName)
        ' Without arguments the text is returned unformatted, so braces stay as written.
        If args Is Nothing OrElse args.Length = 0 Then Return res

        For i = 0 To args.Length - 1
            If TypeOf args(i) Is Date Then
                Dim dat = CType(args(i), Date)
                Dim calendar As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
                ' Formatting a date outside the current calendar's supported range throws, so it
                ' is clamped first; the clamped value replaces the element in the caller's array.
                If dat > calendar.MaxSupportedDateTime Then
                    args(i) = calendar.MaxSupportedDateTime
                ElseIf dat < calendar.MinSupportedDateTime Then
                    args(i) = calendar.MinSupportedDateTime
                End If
            End If
        Next

        ' Texts follow CurrentUICulture, while numbers and dates follow CurrentCulture.
        Return String.Format(System.Globalization.CultureInfo.CurrentCulture, res, args)
    End Function

End Module
