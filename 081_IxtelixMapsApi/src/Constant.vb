''' <summary>
''' PATH_FILES ends with a backslash so file names such as index.html can be appended directly.
''' USERDATAFOLDER has none and serves as the WebView2 user data folder. INTERVAL_VALUE is in
''' milliseconds.
''' </summary>
Class Constant
    ''' <summary>
    ''' Path and file to js Methods
    ''' </summary>
    Friend Shared PATH_FILES As String = $"{Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)}\Ixtelix\Tools\GMaps\Assets\"

    ''' <summary>
    ''' File Data Folder
    ''' </summary>
    Friend Shared USERDATAFOLDER As String = $"{Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)}\Ixtelix\Tools\GMaps"

    ''' <summary>
    ''' Method search by Address
    ''' </summary>
    Friend Const METHOD_ADDRESS As String = "byAddress"

    ''' <summary>
    ''' Method search by LatLong
    ''' </summary>
    Friend Const METHOD_LATLOG As String = "byLatLng"

    ''' <summary>
    ''' Url Ixtelix
    ''' </summary>
    Friend Const URL_IXTELIX As String = "https://www.toolvendor.example/"


    ''' <summary>
    ''' Interval in Timer MyTimer
    ''' </summary>
    Friend Const INTERVAL_VALUE As Integer = 100
End Class
