' Opens a map dialog for a disposition document's delivery address after checking the configured
' Google API key. OpenMap reads the key from the application settings and validates it with a live
' geocoding request through IsValidGoogleApiKey. It then looks up the delivery address and passes
' either its stored geo position or its street address to the maps window. A missing or rejected
' key shows a warning and returns before any window opens.
Imports System.Net.Http
Imports System.Windows
Imports Ixtelix.Windows.Tools
Imports Newtonsoft.Json.Linq

Friend Module DispoDocMapHelper
    Friend Sub OpenMap(App As Api.Application, CurrentDispoDoc As Api.Disposition.DispoDoc)
        UIServices.SetBusyState()

        ' Without a settings manager nothing happens and no message is shown.
        If App.AppSettingsManager IsNot Nothing Then
            Dim ApiKey = Api.AppSettings.AppSettingsHelper.GetGoogleApiKey(App.AppSettingsManager)
            If ApiKey Is Nothing OrElse ApiKey = "" Then
                MessageBox.Show(DispositionStrings.MsgTextGoogleKeyNotFound, "Google Key wurde nicht gefunden!", MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            If Not IsValidGoogleApiKey(ApiKey) Then
                MessageBox.Show(DispositionStrings.MsgInvalidAPIKey, DispositionStrings.MsgTitleInvalidAPIKey, MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If

            ' A missing place key becomes its default value before the lookup; if no address is
            ' found, no window opens and no message appears.
            Dim Address = App.AddressManager.Addresses.Find(CurrentDispoDoc.DeliverAdrPlaceKey.GetValueOrDefault)
            If Address IsNot Nothing Then
                Dim keyGoogleApi = ApiKey.ToString
                Dim MapW As New Ixtelix.Maps.Api.MapsWindow With {.KeyGMaps = keyGoogleApi}
                Dim street = Address.Street
                Dim zipCode = Address.Zip
                Dim place = Address.Place
                ' The name parts are joined with single spaces, so empty parts leave extra spaces
                ' in the label.
                Dim companyName = $"{Address.Name1} {Address.Name2} {Address.Name3}"
                Dim geoPos = Address.GeoPos
                ' A stored geo position wins; the street address is used only when the position is
                ' null or empty.
                If String.IsNullOrEmpty(geoPos) Then
                    MapW.SetAddress(street, zipCode, place, companyName)
                Else
                    MapW.SetGeoPos(street, zipCode, place, geoPos, companyName)
                End If
                MapW.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the HTTP call succeeds and the JSON status field reads "OK"; any
    ''' other status code, any other status or any exception, including a missing status field,
    ''' gives False.
    ''' </summary>
    Private Function IsValidGoogleApiKey(apiKey As String) As Boolean
        Try
            Using client As New HttpClient()
                Dim dummyRequestUri = New Uri($"https://maps.googleapis.com/maps/api/geocode/json?address=1600+CA&key={apiKey}")
                ' Reading .Result blocks the calling thread until the response has arrived.
                Using result = client.GetAsync(dummyRequestUri).Result
                    If result.IsSuccessStatusCode Then
                        Dim data = JObject.Parse(result.Content.ReadAsStringAsync().Result)
                        Dim status = data("status").ToString
                        If status = "OK" Then Return True
                        Return False
                    End If
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function
End Module
