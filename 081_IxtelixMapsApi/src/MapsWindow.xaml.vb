' Defines the map dialog's state and setup. The constructor resets the shared GeoPos and Result,
' rewrites style.css, javascript.js and index.html from resources into the assets folder, and
' points sURL at index.html. Setting KeyGMaps writes the key into that index.html in place of the
' [KEY] placeholder. Closing puts the placeholder back, reports Result through DialogResult and
' disposes the browser. SetAddress or SetGeoPos chooses the search the timer runs, and each
' completed navigation restarts the stopwatch and the polling timer.
Imports System.ComponentModel, System.IO, System.Reflection, System.Text
Imports Microsoft.Web.WebView2.Core, Microsoft.Web.WebView2.Wpf
Imports System.Windows.Threading
Imports System.Windows.Interop
Imports System.Windows
Imports Ixtelix.Windows.Tools

Public Class MapsWindow : Inherits Window

#Region "Variables"
    ''' <summary>
    ''' Shared across instances; only a successful address search sets it True, and the constructor
    ''' resets it to False.
    ''' </summary>
    Public Shared Result As Boolean = False

    ''' <summary>
    ''' Path and file to map
    ''' </summary>
    Dim sURL As String = String.Empty

    ''' <summary>
    ''' Instance of DispatherTimer 
    ''' </summary>
    Private WithEvents MyTimer As New DispatcherTimer()

    ''' <summary>
    ''' Search inputs stored by SetAddress or SetGeoPos and passed, escaped, into the page's script
    ''' calls on each timer tick.
    ''' </summary>
    Private streetValue As String
    Private zipValue As String
    Private placeValue As String
    Private GeoPosValue As String
    Private companyNameValue As String

    ''' <summary>
    ''' Method search by Address od by LatLong
    ''' </summary>
    Dim jsMethod As String = String.Empty

    ''' <summary>
    ''' Intercept time for WebView2 
    ''' </summary>
    Dim stopwatch As New Stopwatch()

    ''' <summary>
    ''' Flag if WebView2 it's initializing
    ''' </summary>
    Private webView2IsInitialized As Boolean

    ''' <summary>
    ''' Google Maps key value
    ''' </summary>
    Private Shared _KeyGMaps As String

#End Region

#Region "Properties"
    ''' <summary>
    ''' Get or Set Property GeoPos (58.58585, 54.44748) 
    ''' </summary>
    Public Shared Property GeoPos() As String

    ''' <summary>
    ''' Get or Set Property GMapsKey 
    ''' </summary>
    Public Property KeyGMaps As String
        Get
            Return _KeyGMaps
        End Get
        Set(value As String)
            _KeyGMaps = value
            ' Each assignment rewrites index.html on disk, and the page is navigated in Loaded, so
            ' the key must be set before the window loads; once [KEY] has been replaced, a later
            ' assignment finds no placeholder to change.
            Call ReplaceKey(_KeyGMaps)
        End Set
    End Property

#End Region

#Region "Contructor and Events"

    ''' <summary>
    ''' Init MapWindow 
    ''' </summary>
    Sub New()
        Trace.WriteLine("Init MapsWindow")
        Call InitializeComponent()

        ' GeoPos and Result are Shared, so values left by a previous window are cleared here.
        GeoPos = String.Empty
        Result = False

        ' Runs before anything edits index.html: it deletes and rewrites the three assets, so any
        ' key written earlier is replaced by the fresh template with its [KEY] placeholder.
        Call CheckFiles()

        sURL = $"{Constant.PATH_FILES}index.html"

    End Sub

    ''' <summary>
    ''' Close MapsWindow
    ''' </summary>
    Private Sub MapWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Call WinStateSaver.Current.SetWindowSizeAndPosition(Me)

        ' Reverses ReplaceKey by turning key= plus the current KeyGMaps value back into [KEY], so
        ' the key does not stay in the file after the window closes.
        If IO.File.Exists(sURL) Then
            Dim sContent As String = IO.File.ReadAllText(sURL)
            sContent = sContent.Replace($"key={KeyGMaps}", "[KEY]")
            Call IO.File.WriteAllText(sURL, sContent)
        End If

        ' The dialog result mirrors Result, so a caller sees True only after an address search
        ' returned coordinates.
        If Result = True Then
            Me.DialogResult = True
        Else
            Me.DialogResult = False
        End If

        Call mapBrowser.Dispose()


    End Sub

    Private Sub MapsWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Call WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub btnReloadMap_Click(sender As Object, e As RoutedEventArgs) Handles btnReloadMap.Click
        ' Reloading raises NavigationCompleted again, which restarts the stopwatch and the polling
        ' timer for another five-second window.
        Call mapBrowser.Reload()
        mapBrowser.Visibility = Visibility.Visible
        btnReloadMap.Visibility = Visibility.Hidden
        txtReload.Visibility = Visibility.Hidden
    End Sub

#End Region

#Region "Function"
    ''' <summary>
    ''' Set the Google Maps key in the map file
    ''' </summary>
    ''' <param name="keyValue"></param>
    Private Sub ReplaceKey(keyValue As String)
        ' Does nothing if index.html is missing; otherwise every [KEY] occurrence becomes key=
        ' followed by the value.
        If IO.File.Exists(sURL) Then
            Dim sContent As String = IO.File.ReadAllText(sURL)
            sContent = sContent.Replace("[KEY]", $"key={keyValue}")
            Call IO.File.WriteAllText(sURL, sContent)
        End If
    End Sub

    Private Sub CheckFiles()
        If IO.Directory.Exists(Constant.PATH_FILES) = False Then
            ' Create the subfolder
            Call IO.Directory.CreateDirectory(Constant.PATH_FILES)
        End If

        If IO.File.Exists(IO.Path.Combine(Constant.PATH_FILES, "style.css")) Then
            Call IO.File.Delete(IO.Path.Combine(Constant.PATH_FILES, "style.css"))
        End If

        If IO.File.Exists(IO.Path.Combine(Constant.PATH_FILES, "javascript.js")) Then
            Call IO.File.Delete(IO.Path.Combine(Constant.PATH_FILES, "javascript.js"))
        End If

        If IO.File.Exists(IO.Path.Combine(Constant.PATH_FILES, "index.html")) Then
            Call IO.File.Delete(IO.Path.Combine(Constant.PATH_FILES, "index.html"))
        End If

        Call IO.File.WriteAllText(IO.Path.Combine(Constant.PATH_FILES, "style.css"), My.Resources.style, System.Text.Encoding.UTF8)
        Call IO.File.WriteAllText(IO.Path.Combine(Constant.PATH_FILES, "javascript.js"), My.Resources.javascript, System.Text.Encoding.UTF8)
        Call IO.File.WriteAllText(IO.Path.Combine(Constant.PATH_FILES, "index.html"), My.Resources.index, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Set Address for searching
    ''' </summary>
    ''' <param name="street"></param>
    ''' <param name="zip"></param>
    ''' <param name="place"></param>
    Public Sub SetAddress(street As String, zip As String, place As String, companyName As String)
        streetValue = street
        zipValue = zip
        placeValue = place
        GeoPosValue = String.Empty
        companyNameValue = companyName
        ' Selecting METHOD_ADDRESS makes the tick call getLocationsByAddress and, on success, read
        ' back GeoPos.
        jsMethod = Constant.METHOD_ADDRESS
    End Sub

    ''' <summary>
    ''' Set GoePos for searching
    ''' </summary>
    ''' <param name="street"></param>
    ''' <param name="zip"></param>
    ''' <param name="place"></param>
    ''' <param name="GeoPos"></param>
    Public Sub SetGeoPos(street As String, zip As String, place As String, GeoPos As String, companyName As String)
        streetValue = street
        zipValue = zip
        placeValue = place
        GeoPosValue = GeoPos
        companyNameValue = companyName
        ' The coordinate search calls getLocationsByLatLng; its success ends polling but sets
        ' neither Result nor GeoPos.
        jsMethod = Constant.METHOD_LATLOG
    End Sub

    ''' <summary>
    ''' Hide Scripting error
    ''' </summary>
    Private Sub MapBrowser_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles mapBrowser.NavigationCompleted
        Me.HideJsScriptErrors(CType(sender, WebView2))
        ' Polling starts 100 ms after navigation; the tick lengthens later retries to 200 ms.
        MyTimer.Interval = New TimeSpan(0, 0, 0, 0, Constant.INTERVAL_VALUE)
        stopwatch.Restart()
        MyTimer.Start()
    End Sub

    Sub HideJsScriptErrors(ByVal wb As WebView2)
        ' Looks up a non-public field by name through reflection; if the field is absent or holds
        ' nothing, the call does nothing, otherwise it sets that object's Silent property to True.
        Dim fld As FieldInfo = GetType(WebView2).GetField("_axIWebView22", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fld IsNot Nothing Then
            Dim obj = fld.GetValue(wb)
            If obj IsNot Nothing Then
                obj.[GetType]().InvokeMember("Silent", BindingFlags.SetProperty, Nothing, obj, New Object() {True})
            End If
        End If
    End Sub

#End Region

End Class
