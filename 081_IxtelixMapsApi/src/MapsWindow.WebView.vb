' Hosts the map page in WebView2 and drives its search. Loaded creates the data folder,
' initializes the environment once, then opens the local index.html when online or the vendor page
' otherwise. After each navigation the timer calls the page function chosen by SetAddress or
' SetGeoPos. It retries while the page reports false, and after five seconds swaps the map for the
' reload prompt. A successful address search then polls for the coordinate string and stores it in
' GeoPos with Result set to True.
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.Wpf
Imports System.IO
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows

Partial Public Class MapsWindow

#Region "Methods"

    ''' <summary>
    ''' Initialize WebView2 Component 
    ''' </summary>
    ''' <param name="userDataFolder"></param>
    ''' <returns></returns>
    Private Async Function InitializeCoreWebView2Async(Optional userDataFolder As String = "") As Task
        Dim corewebview2Options As CoreWebView2EnvironmentOptions = Nothing
        Dim webViewEnvironment As CoreWebView2Environment = Nothing
        ' The flag is set before the first Await, so a second call made while creation is still
        ' pending skips initialization instead of creating another environment.
        If Not (webView2IsInitialized) Then
            webView2IsInitialized = True
            ' With no folder given, the browser profile goes under the temp directory in a
            ' subfolder named after the executing assembly.
            If String.IsNullOrEmpty(userDataFolder) Then
                userDataFolder =
                    Path.Combine(Path.GetTempPath(), Assembly.GetExecutingAssembly().GetName().Name)
            End If
            webViewEnvironment =
                Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, corewebview2Options)

            Await mapBrowser.EnsureCoreWebView2Async(webViewEnvironment)
        End If
    End Function

    ''' <summary>
    ''' Load Window and start navigate 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub MapWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Trace.Write("Set uri")

        ' The folder must exist before it is handed to the environment as its user data folder.
        If Not Directory.Exists(Constant.USERDATAFOLDER) Then
            ' Create the subfolder
            Call Directory.CreateDirectory(Constant.USERDATAFOLDER)
        End If

        Await InitializeCoreWebView2Async(Constant.USERDATAFOLDER)

        If Not IsNothing(mapBrowser.CoreWebView2) Then
            Dim webViewEnvironment As CoreWebView2Environment =
                    mapBrowser.CoreWebView2.Environment
            Trace.Write($"UDF: {webViewEnvironment.UserDataFolder}")
        End If

        ' Only when online is the local index.html opened; otherwise the window shows the vendor
        ' address from Constant.
        If InternetConnection.IsConnectedToInternet = True Then
            Dim uri As Uri = New Uri(sURL)
            mapBrowser.Source = uri
        Else
            Dim uri As Uri = New Uri(Constant.URL_IXTELIX)
            mapBrowser.Source = uri
        End If
    End Sub

    ''' <summary>
    ''' Set Timer Tick
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Async Sub MyTimer_TickAsync(ByVal sender As Object, ByVal e As EventArgs) Handles MyTimer.Tick
        'Stop Timer
        MyTimer.Stop()

        Dim locaResult As Object = False
        Dim searchByAddress As Boolean = False

        Try
            ' Read Internet Connection
            If InternetConnection.IsConnectedToInternet = True Then

                Select Case jsMethod
                    Case Constant.METHOD_ADDRESS
                        locaResult = Await mapBrowser.ExecuteScriptAsync($"getLocationsByAddress('{JsEncode(streetValue)}', '{JsEncode(zipValue)}', '{JsEncode(placeValue)}', '{JsEncode(companyNameValue)}');")
                        searchByAddress = True

                    Case Constant.METHOD_LATLOG
                        locaResult = Await mapBrowser.ExecuteScriptAsync($"getLocationsByLatLng('{JsEncode(streetValue)}', '{JsEncode(zipValue)}', '{JsEncode(placeValue)}', '{JsEncode(GeoPosValue)}', '{JsEncode(companyNameValue)}');")

                    Case Else
                        MessageBox.Show("Use method (SetAddress or SetGeoPos)")
                End Select

            End If

            ' ExecuteScriptAsync returns JSON text such as "true" or "false", which
            ' Convert.ToBoolean parses; the initial False also lands here when offline or when no
            ' search method was chosen.
            If Convert.ToBoolean(locaResult) = False Then
                ' The stopwatch was restarted on NavigationCompleted, so at 200 ms per retry the
                ' page gets roughly 25 further tries before the reload prompt appears.
                If stopwatch.Elapsed.TotalSeconds >= 5 Then
                    stopwatch.Stop()
                    txtReload.Visibility = Visibility.Visible
                    btnReloadMap.Visibility = Visibility.Visible
                    mapBrowser.Visibility = Visibility.Hidden
                    Exit Sub

                Else
                    MyTimer.Interval = New TimeSpan(0, 0, 0, 0, 200)
                    MyTimer.Start()
                End If
            Else
                If searchByAddress Then
                    GeoPos = String.Empty
                    Do
                        GeoPos = Await mapBrowser.ExecuteScriptAsync("getLatLngString();")

                        ' Script results come back JSON-encoded, so a string arrives wrapped in
                        ' double quotes; stripping them leaves text like 58.58585, 54.44748, while
                        ' an empty script string becomes "" and keeps the loop polling every 100
                        ' ms.
                        GeoPos = GeoPos.Trim(Chr(34)) ' Remove Double Quote 
                        Await Task.Delay(100)
                    Loop While GeoPos Is Nothing Or GeoPos = ""
                    Result = True
                End If
                stopwatch.Stop()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Escape a value for a single-quoted JavaScript string
    ''' </summary>
    ''' <param name="value"></param>
    ''' <returns></returns>
    Private Shared Function JsEncode(value As String) As String
        ' Backslashes are doubled first so the escapes added after them are not doubled again; for
        ' example O'Brien becomes O\'Brien inside the single-quoted script argument.
        If value Is Nothing Then Return String.Empty
        Return value.Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n")
    End Function

#End Region

End Class
