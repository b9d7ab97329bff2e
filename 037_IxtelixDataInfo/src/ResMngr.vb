Imports System.Globalization
Imports System.Resources


''' <summary>
''' Klasse zum laden der richtigen Assembly
''' mit den Sprachinformationen.
''' </summary>
Friend Module ResMngr

#Region " Fields "

    ''' <summary>
    ''' Statische Referenz auf den Resourcemanagen mit den Message-Informationen
    ''' </summary>
    Private s_resMgr As ResourceManager = New ResourceManager(GetType(ResMngr).Namespace & ".SqlStrings", GetType(ResMngr).Assembly)

    ''' <summary>
    ''' Zugriff auf den statischen Resource-Manager mit dem String-Informationen
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property Manager() As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property
#End Region

#Region " Special Methods "
    ''' <summary>
    ''' Gibt den Text aus den Sprachinformationen einer Message-Shortcut,
    ''' welcher im Sprachinformation hinterlegt ist, zurück und berücksichtigt
    ''' die aktuelle UI-Culture.
    ''' </summary>
    ''' <param name="resourceName">The resource name.</param>
    ''' <returns>Returns the current message text that shortcut represent.</returns>
    Public Function [Get](resourceName As String) As String
        ' Culture fallback applies: a name missing for the UI culture comes from the neutral
        ' resources, and a name missing everywhere returns Nothing.
        Return s_resMgr.GetString(resourceName, CultureInfo.CurrentUICulture)
    End Function

    ''' <summary>
    ''' Returns the resource identified by resourceName  converted to a <b>Integer</b> value.
    ''' </summary>
    ''' <param name="resourceName">The resource name.</param>
    ''' <returns>Returns the resource identified by resourceName as a <b>Integer</b>.</returns>
    Public Function GetInt(resourceName As String) As Integer
        ' A missing resource gives 0, since CInt of Nothing is 0. A string resource such as
        ' "12" converts, and a non-numeric one throws InvalidCastException.
        Return CInt(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    ''' <summary>
    ''' Returns the resource identified by resourceName  converted to a <b>Boolean</b> value.
    ''' </summary>
    ''' <param name="resourceName">The resource name.</param>
    ''' <returns>Returns the resource identified by resourceName as a <b>Boolean</b>.</returns>
    Public Function GetBool(resourceName As String) As Boolean
        ' A missing resource gives False, since CBool of Nothing is False.
        Return CBool(s_resMgr.GetObject(resourceName, CultureInfo.CurrentUICulture))
    End Function

    ''' <summary>
    ''' Eine Platzhalterbehandlung für die Parameter
    ''' der Messages aus der Resource
    ''' </summary>
    ''' <param name="resourceName">Resource-Name</param>
    ''' <param name="args">Parameter</param>
    ''' <returns>Formatierte Meldung</returns>
    Public Function Format(resourceName As String, ParamArray args As Object()) As String
        ' Text is looked up by UI culture but formatted with CurrentCulture.
        Dim msg As String = [Get](resourceName)
        ' Without args, the placeholders are returned unformatted.
        If args Is Nothing OrElse args.Length = 0 Then
            Return msg
        End If
        For i As Integer = 0 To args.Length - 1
            ' Dates outside the current calendar's supported range are clamped, since
            ' formatting them under that calendar throws. Elements are replaced in place, so
            ' an array passed directly as args is changed for the caller.
            If TypeOf args(i) Is DateTime Then
                Dim date1 As DateTime = CDate(args(i))
                Dim calendar As Calendar = DateTimeFormatInfo.CurrentInfo.Calendar
                If date1 > calendar.MaxSupportedDateTime Then
                    args(i) = calendar.MaxSupportedDateTime
                ElseIf date1 < calendar.MinSupportedDateTime Then
                    args(i) = calendar.MinSupportedDateTime
                End If
            End If
        Next
        Return String.Format(CultureInfo.CurrentCulture, msg, args)
    End Function
#End Region
End Module
