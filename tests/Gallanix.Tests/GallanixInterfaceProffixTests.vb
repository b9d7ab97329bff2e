Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Gallanix.Interface.Proffix
Imports Newtonsoft.Json.Linq
Imports Xunit

Public Class GallanixInterfaceProffixTests

    ''' <summary>
    ''' Test stand-in of a PROFFIX REST server on 127.0.0.1: login with a session id, addresses and
    ''' debtor bookings kept in memory, filtered by AdressNr or Belegnummer.
    ''' </summary>
    Private NotInheritable Class PxServer
        Implements IDisposable
        ''' <summary>
        ''' The listener that Serve reads from; Dispose closes it, which ends Serve.
        ''' </summary>
        Private ReadOnly _listener As New HttpListener()
        Public ReadOnly Property BaseUrl As String
        ''' <summary>
        ''' One entry per request as method, route, session header in brackets and body; the tests
        ''' read index 0 as the login.
        ''' </summary>
        Public ReadOnly Property Requests As New List(Of String)
        ''' <summary>
        ''' These lists answer the GET routes and grow with each POST; tests may also seed them
        ''' before the export runs.
        ''' </summary>
        Public ReadOnly Property Addresses As New List(Of JObject)
        Public ReadOnly Property Bookings As New List(Of JObject)
        ''' <summary>
        ''' When set, GET DEB/Buchung answers 500 with an empty body instead of the booking list.
        ''' </summary>
        Public Property FailBookingLookup As Boolean

        Public Sub New()
            ' Port 0 lets the OS pick a free port; it is read and released so the HttpListener can
            ' take it.
            Dim tcp As New TcpListener(IPAddress.Loopback, 0)
            tcp.Start()
            Dim port As Integer = CType(tcp.LocalEndpoint, IPEndPoint).Port
            tcp.Stop()
            BaseUrl = $"http://127.0.0.1:{port}/pxapi/v4"
            _listener.Prefixes.Add($"http://127.0.0.1:{port}/")
            _listener.Start()
            ' Serve runs on a pool thread for the server's lifetime, handling one request at a
            ' time.
            Task.Run(AddressOf Serve)
        End Sub

        Private Sub Serve()
            While _listener.IsListening
                Dim ctx As HttpListenerContext
                Try
                    ' GetContext throws once Dispose has closed the listener, which is how the
                    ' loop ends.
                    ctx = _listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                Dim body As String = New StreamReader(ctx.Request.InputStream).ReadToEnd()
                ' The unescaped route relative to /pxapi/v4/, query included, e.g. ADR/Adresse for
                ' a plain POST.
                Dim route As String = Uri.UnescapeDataString(ctx.Request.Url.PathAndQuery).Substring("/pxapi/v4/".Length)
                SyncLock Requests
                    Requests.Add($"{ctx.Request.HttpMethod} {route} [{ctx.Request.Headers("PxSessionId")}] {body}")
                End SyncLock
                Dim status As Integer = 404, answer As String = ""
                ' Text after the last '=', trimmed: a route ending in "=1001" gives "1001", which
                ' the GET cases compare with AdressNr or Belegnummer.
                Dim filterNr As String = route.Split("="c).Last().Trim()
                ' Dispatch on method plus path without the query; any other route keeps 404 and an
                ' empty body.
                Select Case ctx.Request.HttpMethod & " " & route.Split("?"c)(0)
                    Case "POST PRO/Login"
                        ' The login is accepted only when the body's Passwort is the SHA-256 hex
                        ' of the plain password, so the client must hash it before sending.
                        If JObject.Parse(body)("Passwort").ToString() = ToHex("geheim") Then
                            ' Every later request must carry this id, which the tests check as
                            ' [px-1].
                            ctx.Response.Headers.Add("PxSessionId", "px-1")
                            status = 201
                        Else
                            status = 401
                        End If
                    Case "GET ADR/Adresse"
                        status = 200 : answer = New JArray(Addresses.Where(Function(a) a("AdressNr").ToString() = filterNr)).ToString(Newtonsoft.Json.Formatting.None)
                    Case "POST ADR/Adresse"
                        status = 201 : Addresses.Add(JObject.Parse(body))
                    Case "GET DEB/Buchung"
                        ' Exit Select still falls through to writing the 500 status and the empty
                        ' answer.
                        If FailBookingLookup Then status = 500 : Exit Select
                        status = 200 : answer = New JArray(Bookings.Where(Function(b) b("Belegnummer").ToString() = filterNr)).ToString(Newtonsoft.Json.Formatting.None)
                    Case "POST DEB/Buchung"
                        Dim booking As JObject = JObject.Parse(body)
                        ' Numbers start at 50 and rise with the list size, so seeded bookings
                        ' shift the next number.
                        booking("BuchungNr") = 50 + Bookings.Count
                        status = 201 : Bookings.Add(booking)
                End Select
                ctx.Response.StatusCode = status
                Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(answer)
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ' Close sends the response; until then the client keeps waiting.
                ctx.Response.Close()
            End While
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _listener.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Lowercase hex of the SHA-256 of the UTF-8 bytes, 64 characters, matching what the login case
    ''' expects.
    ''' </summary>
    Private Shared Function ToHex(value As String) As String
        Using sha = Global.System.Security.Cryptography.SHA256.Create()
            Return String.Concat(sha.ComputeHash(Text.Encoding.UTF8.GetBytes(value)).Select(Function(b) b.ToString("x2")))
        End Using
    End Function

    Private Shared Function NewTask(app As Api.Application, server As PxServer, log As Ixtelix.Core.Logging.SimpleLogger) As ProffixExportTask
        ' PxModule is a comma list; the login tests expect it sent as the array ["FIB","DEB"]. The
        ' password is the plain one that the server compares in hashed form.
        Dim settings As New ConnectionSettingsViewModel(log) With {.BaseUrl = server.BaseUrl, .Database = "DEMO", .Username = "gx", .Password = "geheim", .PxModule = "FIB, DEB"}
        ' DeptorAccount 1100 reappears as the debit account (SollKonto) of the posted booking.
        Return New ProffixExportTask(app, Nothing, log) With {.ConnectionSettings = settings, .DeptorAccount = "1100", .OnlyNotExported = True, .InvNr = "1001"}
    End Function

    <Fact>
    Public Async Function Export_LogsIn_AndCreatesTheMissingAddress_AnInvoiceWithoutLinesIsSkipped() As Task
        Dim app = GallanixInterfaceAbacusTests.NewApp()
        ' No lines are given, so the invoice has no positions.
        GallanixInterfaceAbacusTests.AddInvoice("1001", 54.05D, False)
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_px_" & Guid.NewGuid().ToString("N"))
        Using server As New PxServer(), log = GallanixInterfaceAbacusTests.NewLog(dir)
            Await NewTask(app, server, log).Start()

            ' The login is the first request and carries no session id yet, hence the empty
            ' brackets.
            Assert.StartsWith("POST PRO/Login [] {""Datenbank"":{""Name"":""DEMO""},""Benutzer"":""gx""", server.Requests(0))
            Assert.Contains("""Module"":[""FIB"",""DEB""]", server.Requests(0))
            Assert.All(server.Requests.Skip(1), Sub(r) Assert.Contains("[px-1]", r))
            Dim adr As JObject = server.Addresses.Single()
            ' The address is built from the invoice's customer, with LandNr nested under Land.
            Assert.Equal({"4711", "Muster AG", "8000", "Zürich", "CH"}, {adr("AdressNr"), adr("Name"), adr("PLZ"), adr("Ort"), adr("Land")("LandNr")}.Select(Function(t) t.ToString()))
            ' The address is still created, but without positions no booking is posted and the
            ' invoice stays undelivered.
            Assert.Empty(server.Bookings)
            Assert.Contains("""1001"" wurde nicht exportiert, weil keine Positionen", log.GetLogText())
        End Using
        Assert.False(GallanixInterfaceAbacusTests.IsDelivered("1001"))
    End Function

    <InvoiceLinesFact>
    Public Async Function Export_LogsIn_CreatesTheAddress_PostsTheBooking_AndMarksTheInvoiceDelivered() As Task
        Dim app = GallanixInterfaceAbacusTests.NewApp()
        ' Two lines of 50 + 4.05 = 54.05 each sum to 108.10, 0.05 under the total 108.15.
        GallanixInterfaceAbacusTests.AddInvoice("1001", 108.15D, False, ("3200", 50D, 4.05D), ("3200", 50D, 4.05D))
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_px_" & Guid.NewGuid().ToString("N"))
        Using server As New PxServer(), log = GallanixInterfaceAbacusTests.NewLog(dir)
            Assert.True(Await NewTask(app, server, log).Start())

            Assert.StartsWith("POST PRO/Login [] {""Datenbank"":{""Name"":""DEMO""},""Benutzer"":""gx""", server.Requests(0))
            Assert.Contains("""Module"":[""FIB"",""DEB""]", server.Requests(0))
            Assert.All(server.Requests.Skip(1), Sub(r) Assert.Contains("[px-1]", r))
            Dim adr As JObject = server.Addresses.Single()
            Assert.Equal({"4711", "Muster AG", "8000", "Zürich", "CH"}, {adr("AdressNr"), adr("Name"), adr("PLZ"), adr("Ort"), adr("Land")("LandNr")}.Select(Function(t) t.ToString()))
            Dim booking As JObject = server.Bookings.Single()
            Assert.Equal(1001, CInt(booking("Belegnummer")))
            Assert.Equal(4711, CInt(booking("Adresse")("AdressNr")))
            Assert.Equal(2, CInt(booking("Kondition")("KonditionNr")))
            Dim lines As JArray = booking("Buchungen")
            ' Debit 1100 with the total; credit 3200 with the grouped lines (108.10) and a
            ' rounding line of 0.05 on 3995.
            Assert.Equal("1100", lines(0)("SollKonto")("KontoNr").ToString())
            Assert.Equal(108.15D, CDec(lines(0)("Betraege")(0)("BetragSW")))
            Assert.Equal({"3200", "311"}, {lines(1)("HabenKonto")("KontoNr").ToString(), lines(1)("Steuercode")("SteuercodeNr").ToString()})
            ' Both lines are grouped on 3200: net 108.10 and tax 2 × 4.05 = 8.10, booked with a
            ' negative sign.
            Assert.Equal({108.1D, -8.1D}, {CDec(lines(1)("Betraege")(0)("BetragSW")), CDec(lines(1)("SteuerbuchungSW"))})
            Assert.Equal("3995", lines(2)("HabenKonto")("KontoNr").ToString())
            Assert.Equal(0.05D, CDec(lines(2)("Betraege")(0)("BetragSW")))
        End Using
        Assert.True(GallanixInterfaceAbacusTests.IsDelivered("1001"))
    End Function

    <InvoiceLinesFact>
    Public Async Function BookingThatExists_IsNotPostedAgain_ButTheInvoiceCountsAsDelivered() As Task
        ' The ExistingBookings window that then opens is WPF, which does not run here.
        Dim app = GallanixInterfaceAbacusTests.NewApp()
        GallanixInterfaceAbacusTests.AddInvoice("1001", 54.05D, False, ("3200", 50D, 4.05D))
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_px_" & Guid.NewGuid().ToString("N"))
        Using server As New PxServer(), log = GallanixInterfaceAbacusTests.NewLog(dir)
            ' Seeded as booking 7 with Belegnummer 1001, so the lookup before posting finds it.
            server.Bookings.Add(JObject.Parse("{""BuchungNr"":7,""Belegnummer"":1001}"))
            ' Start returns False when the booking already exists and posts nothing; Single with
            ' number 7 proves no second booking was added.
            Assert.False(Await NewTask(app, server, log).Start())
            Assert.Equal(7, CInt(server.Bookings.Single()("BuchungNr")))
            Assert.Contains("""1001"" existiert bereits in Proffix", log.GetLogText())
        End Using
        ' Although nothing was posted, the invoice is marked delivered.
        Assert.True(GallanixInterfaceAbacusTests.IsDelivered("1001"))
    End Function

    <Fact>
    Public Async Function BookingLookup_GivesNothingOrTheNumbers_AndAFailedLookupThrows() As Task
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_px_" & Guid.NewGuid().ToString("N"))
        ' The client is used directly here, without logging in; the server does not check the
        ' session id.
        Using server As New PxServer(), log = GallanixInterfaceAbacusTests.NewLog(dir), client As New ProffixClient(server.BaseUrl, log)
            ' No matching booking gives Nothing rather than an empty list.
            Assert.Null(Await client.GetExistingBookingNrAsync(1001))
            server.Bookings.Add(JObject.Parse("{""BuchungNr"":57,""Belegnummer"":1001}"))
            ' A match gives its BuchungNr values as strings.
            Assert.Equal({"57"}, Await client.GetExistingBookingNrAsync(1001))
            ' A lookup answered with an error is no booking list, so it must not read as existing.
            server.FailBookingLookup = True
            Await Assert.ThrowsAnyAsync(Of Exception)(Function() client.GetExistingBookingNrAsync(1001))
        End Using
    End Function

    <Fact>
    Public Sub Password_IsSavedEncrypted_AndReadBackAsTyped()
        Dim unused As New ConnectionSettingsViewModel(Nothing) With {.Password = "geheim"}
        ' The settings class is reached by reflection through its shared Default instance;
        ' indexing by name returns the stored Password value.
        Dim saved = CType(GetType(ConnectionSettingsViewModel).Assembly.GetType("Gallanix.Interface.Proffix.My.MySettings").GetProperty("Default").GetValue(Nothing), Global.System.Configuration.ApplicationSettingsBase)
        ' Setting Password on the first view model already stored it; the stored text must not
        ' contain the plain password.
        Assert.DoesNotContain("geheim", CStr(saved("Password")))
        ' A fresh view model decrypts the stored value back to the typed password.
        Assert.Equal("geheim", New ConnectionSettingsViewModel(Nothing).Password)
    End Sub

    <Fact>
    Public Sub AutoBalance_CountsALineWithBothAccountsOnBothSides_AndBooksOnlyTheRoundingGap()
        Dim line = Function(soll As String, haben As String, amount As Decimal) New BookingLine With {
            .SollKonto = If(soll Is Nothing, Nothing, New Konto With {.KontoNr = soll}),
            .HabenKonto = If(haben Is Nothing, Nothing, New Konto With {.KontoNr = haben}),
            .Betraege = {New Betraege With {.BetragSW = amount}}}
        ' Debit side: 100 + 40 = 140; credit side: 99.97 + 40 = 139.97. The 1020/1100 line counts
        ' on both sides, so it cancels out.
        Dim booking As New Booking With {.Buchungen = New List(Of BookingLine) From {line("1100", Nothing, 100D), line(Nothing, "3200", 99.97D), line("1020", "1100", 40D)}}
        booking.AutoBalance()
        Assert.Equal(4, booking.Buchungen.Count)
        ' The gap of 0.03 is appended as a fourth line, credited to 3995.
        Assert.Equal("3995", booking.Buchungen(3).HabenKonto.KontoNr)
        Assert.Equal(0.03D, booking.Buchungen(3).Betraege(0).BetragSW)
    End Sub

End Class
