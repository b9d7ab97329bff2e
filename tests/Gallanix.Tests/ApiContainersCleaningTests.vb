Imports Api.Address
Imports Api.ContainersCleaning
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiContainersCleaningTests

    Private Shared tablesCreated As Boolean
    ''' <summary>
    ''' Each test gets its own Application, and Mgr and the address manager are taken from it; the
    ''' constructor sets its connection.
    ''' </summary>
    Private ReadOnly App As New Api.Application()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblTours", "tblTourTypes", "tblTourToAdr", "tblContToAdrTour", "tblCleaned", "tblAddresses", "tblContacts", "tblObjectItems")
            tablesCreated = True
        End If
        Assert.True(App.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    Private ReadOnly Property Mgr As ContainersCleaningManager
        Get
            Return App.ContainersCleaningManager
        End Get
    End Property

    ''' <summary>
    ''' The street also serves as Name1, and the address is saved at once.
    ''' </summary>
    Private Function NewAddress(zip As String, street As String) As Address
        Dim adr As Address = App.AddressManager.Addresses.AddNew()
        adr.Name1 = street
        adr.Zip = zip
        adr.Street = street
        Assert.True(adr.Save(False), adr.Error)
        Return adr
    End Function

    Private Function NewTour(code As String) As Tour
        Dim tour As Tour = Mgr.Tours.AddNew()
        tour.TourCode = code
        Assert.True(tour.Save(False), tour.Error)
        Return tour
    End Function

    ''' <summary>
    ''' The stop is added through the tour's list, so it belongs to that tour. It is marked active,
    ''' which the one-active-stop-per-tour rule looks at.
    ''' </summary>
    Private Shared Function NewStop(tour As Tour, adr As Address) As ToursAdr
        Dim stp As ToursAdr = tour.ToursAdrs.AddNew()
        stp.AdrKey = adr.Key
        stp.IsActive = True
        Assert.True(stp.Save(False), stp.Error)
        Return stp
    End Function

    ''' <summary>
    ''' Containers get a random type key and run from a month ago to 31 Dec 2099 unless validTo is
    ''' given; the tests pass "" for a container without a scan ID.
    ''' </summary>
    Private Shared Function NewContainer(stp As ToursAdr, scanId As String, Optional validTo As Date? = Nothing) As ContToAdrTour
        Dim cont As ContToAdrTour = stp.ContToAdrTours.AddNew()
        cont.ContTypeKey = Guid.NewGuid()
        cont.Amount = 1
        cont.ValidFrom = Date.Today.AddMonths(-1)
        cont.ValidTo = If(validTo, New Date(2099, 12, 31))
        cont.ScanId = scanId
        Assert.True(cont.Save(False), cont.Error)
        Return cont
    End Function

    ' 047 DataTableObject.AddNew adds a row a second time when attaching it already rebuilt the list
    ' (ToursAdr's "Tour" change refreshes Tour.ToursAdrs), so the tour lists a new stop twice and
    ' numbers 4 stops. Runs again once AddNew adds only a row the list does not hold.
    <Fact>
    Public Sub Tour_SortsItsStopsByPlace()
        Dim tour = NewTour("S1")
        Dim a = NewStop(tour, NewAddress("8000", "Bahnhofstrasse"))
        Dim b = NewStop(tour, NewAddress("3000", "Hauptweg"))
        Dim c = NewStop(tour, NewAddress("8000", "Altweg"))
        tour.SortByPlace = True
        ' Stops are ordered by zip, then by street: 3000 Hauptweg (b), 8000 Altweg (c), 8000
        ' Bahnhofstrasse (a). SortOrderRpt numbers them 1 to 3.
        tour.SetSortNrByPlace()

        ' A new Application reads the stored order, not the objects in memory.
        Dim stops = New Api.Application().ContainersCleaningManager.Tours.Find(tour.Key).Locations
        Assert.Equal({b.Key, c.Key, a.Key}, stops.Select(Function(s) s.Key).ToArray())
        Assert.Equal({1, 2, 3}, stops.Select(Function(s) s.SortOrderRpt).ToArray())
    End Sub

    <Fact>
    Public Sub AnAddress_HasOneActiveStopPerTour()
        Dim adr = NewAddress("6000", "Seeweg")
        Dim tour = NewTour("A1")
        NewStop(tour, adr)
        Dim second As ToursAdr = tour.ToursAdrs.AddNew()
        second.AdrKey = adr.Key
        second.IsActive = True
        ' The address already has an active stop on this tour, so a second active one is refused;
        ' saved as inactive, it is accepted.
        Assert.False(second.Save(False))
        Assert.Contains("tweemaal", second.Error)
        second.IsActive = False
        Assert.True(second.Save(False), second.Error)
    End Sub

    <Fact>
    Public Sub ValidContainers_AreThoseInForceOnTheDay()
        Dim stp = NewStop(NewTour("V1"), NewAddress("4000", "Rheinweg"))
        ' There are three containers: one open until 2099, one ending yesterday and one deleted.
        Dim valid = NewContainer(stp, "")
        NewContainer(stp, "", Date.Today.AddDays(-1))
        Dim deleted = NewContainer(stp, "")
        deleted.IsDeleted = True
        Assert.True(deleted.Save(False))

        ' Today only the open container is in force. Yesterday the one ending that day counts too,
        ' so ValidTo includes its own day. The deleted one never counts.
        Assert.Equal(valid.Key, stp.ValidContainers(Date.Today).Single().Key)
        Assert.Equal(2, stp.ValidContainers(Date.Today.AddDays(-1)).Count)
    End Sub

    <Fact>
    Public Sub ScanId_OnASecondPlace_IsRefused_AndDeleteDuplicateScanIds_KeepsTheLastPlaced()
        Dim tour = NewTour("D1")
        Dim first = NewContainer(NewStop(tour, NewAddress("9000", "Marktgasse")), "SC-7")
        Dim other = NewStop(tour, NewAddress("9001", "Bergweg"))
        Dim refused As ContToAdrTour = other.ContToAdrTours.AddNew()
        refused.ContTypeKey = Guid.NewGuid()
        refused.Amount = 1
        refused.ScanId = "SC-7"
        ' Another stop's container already holds this scan ID, so the save is refused.
        Assert.False(refused.Save(False))
        Assert.Contains("geregistreerd", refused.Error)

        ' The tablets' import writes scan IDs without these checks.
        Dim moved = NewContainer(other, "")
        ' These rows are written by SQL, so no check runs. Both containers now carry SC-7: moved
        ' has today's DeputyDate, and first has one three days back.
        TestDb.Execute($"UPDATE [tblContToAdrTour] SET [ScanId] = 'SC-7', [DeputyDate] = '{Date.Today:yyyy-MM-dd}' WHERE [Key] = '{moved.Key}'")
        TestDb.Execute($"UPDATE [tblContToAdrTour] SET [DeputyDate] = '{Date.Today.AddDays(-3):yyyy-MM-dd}' WHERE [Key] = '{first.Key}'")
        ' Of the two rows sharing SC-7, the one with the later DeputyDate keeps it. The other
        ' loses its scan ID, and its DeputyDate shows up as LastEmptying.
        Assert.True(Mgr.DeleteDuplicateScanIds())

        Dim conts = New Api.Application().ContainersCleaningManager.ContToAdrTours
        Assert.Equal("SC-7", conts.Find(moved.Key).ScanId)
        Assert.Equal("", conts.Find(first.Key).ScanId)
        Assert.Equal(Date.Today.AddDays(-3), conts.Find(first.Key).LastEmptying.Value)
    End Sub

    <Fact>
    Public Sub CopyTour_CopiesTheStopWithItsContainers()
        Dim adr = NewAddress("7000", "Postplatz")
        Dim tour = NewTour("K1")
        NewStop(tour, NewAddress("7001", "Dorfweg"))
        Dim stp = NewStop(tour, adr)
        stp.CleaningOnly = True
        Assert.True(stp.Save(False), stp.Error)
        NewContainer(stp, "")
        NewContainer(stp, "K-1")

        ' The copy stands on the same tour until another is chosen (AddressToursViewModel); its
        ' containers, read again when the window selects the copy, find the stored copy through
        ' the manager's list, and one of them edited is saved with it.
        Dim copy = stp.CopyTour(tour.ToursAdrs)
        ' After Requery the list holds the stored containers of the copy, so the checks below see
        ' what CopyTour saved.
        copy.ContToAdrTours.Requery()
        ' The copy is a new stop on the same address.
        Assert.NotEqual(stp.Key, copy.Key)
        Assert.Equal(adr.Key, copy.AdrKey)
        ' Assert.Same checks that the copied container reaches the very Address object used in
        ' this test, not a second one loaded for it.
        Assert.Same(adr, copy.ContToAdrTours.Single(Function(c) c.ScanId = "K-1").TourAdr.Adr)
        copy.ContToAdrTours.Single(Function(c) c.ScanId = "K-1").Price1 = 5D
        ' The copy is moved to a new tour, and saving it stores the edited price with it.
        copy.TourKey = NewTour("K2").Key
        Assert.True(copy.Save(False), copy.Error)
        ' The window's Save then reads the new tour's stops (only the inactive copy) and numbers them.
        copy.Tour.Locations.Requery()
        copy.Tour.UpdateTourList()
        Dim read = New Api.Application().ContainersCleaningManager.ToursAdrs.Find(copy.Key)
        ' The stored copy holds both containers, and the original still has its own two, so
        ' copying left the source unchanged.
        Assert.Equal(2, read.ContToAdrTours.Count)
        Assert.Equal(adr.Key, read.ContToAdrTours.Single(Function(c) c.ScanId = "K-1").TourAdr.AdrKey)
        Assert.Equal(2, stp.ContToAdrTours.Count)
    End Sub

    ' The address tab adds stops through its own list (AddressToursViewModel.CreateNew), so two
    ' stops on one tour both get SortOrder 1; its Save reads the tour's stops again and
    ' UpdateTourList numbers them.
    <Fact>
    Public Sub UpdateTourList_NumbersStopsAddedThroughTheAddressTab()
        Dim tour = NewTour("N1")
        ' The tour starts empty, so the numbers 1 and 2 can come only from the two stops added
        ' here.
        Assert.Empty(tour.Locations)
        For Each street In {"Ahornweg", "Birkenweg"}
            Dim adr = NewAddress("5000", street)
            ' This list is built for the address, not the tour, so the stop reaches the tour only
            ' through TourKey.
            Dim stp As ToursAdr = New ToursAdrs(Mgr, adr.Key).AddNew()
            stp.AdrKey = adr.Key
            stp.IsActive = True
            stp.TourKey = tour.Key
            Assert.True(stp.Save(False), stp.Error)
        Next
        tour.Locations.Requery()
        tour.UpdateTourList()
        Dim stops = New Api.Application().ContainersCleaningManager.Tours.Find(tour.Key).Locations
        Assert.Equal({1, 2}, stops.Select(Function(s) s.SortOrder).ToArray())
    End Sub

    ' A stop given another tour (the address tab's tour choice) is not yet in that tour's list.
    <Fact>
    Public Sub AStopMissingFromTheTourList_LeavesLaterMovesWorking()
        Dim tour = NewTour("X1")
        Dim a = NewStop(tour, NewAddress("3900", "Furkaweg"))
        Dim b = NewStop(tour, NewAddress("3901", "Grimselweg"))
        ' UpdateTourList numbers a and b as 1 and 2.
        tour.UpdateTourList()
        Dim other = NewStop(NewTour("X2"), NewAddress("3902", "Sustenweg"))
        ' The moved stop takes SortOrder 2 on tour X1 without being in X1's list.
        other.TourKey = tour.Key
        other.SortOrder = 2

        ' Moving a to 2 swaps it with b, which takes 1, even though a stop outside the list also
        ' holds 2.
        a.SortOrder = 2
        Assert.Equal(1, b.SortOrder)
    End Sub

    <Fact>
    Public Sub LoadLocations_OfACollectionSite_KnowTheSite_AndANewOneIsLinkedToIt()
        Dim site = NewStop(NewTour("C1"), NewAddress("2500", "Seevorstadt"))
        Dim loads = site.LoadLocations
        ' The load locations list carries the site's street, and a load location added to it is
        ' linked to the site through CollectionSiteKey.
        Assert.Equal("Seevorstadt", loads.Street)
        Dim load As ToursAdr = loads.AddNew()
        Assert.Equal(site.Key, load.CollectionSiteKey)
    End Sub

    <Fact>
    Public Sub Mirror_IsTheContainerOnAnotherTour_AndFollowsIt()
        Dim adr = NewAddress("1000", "Rue du Lac")
        Dim master = NewContainer(NewStop(NewTour("M1"), adr), "M-9")
        Dim target = NewStop(NewTour("M2"), adr)

        ' The mirror copies the master container onto the target stop with the same scan ID and
        ' type. It is flagged IsMirror and stored with MirrorKey pointing at the master.
        Dim mirror = master.CreateMirror(target)
        Assert.True(mirror.IsMirror)
        Assert.True(master.HasMirrors)
        Assert.Equal("M-9", mirror.ScanId)
        Dim read = New Api.Application().ContainersCleaningManager.ToursAdrs.Find(target.Key).ContToAdrTours.Single()
        Assert.Equal(master.Key, read.MirrorKey)
        Assert.Equal(master.ContTypeKey, read.ContTypeKey)

        ' The master's ContToAdrTours lists its mirror, and setting Amount on the master changes
        ' the mirror as well.
        master.Amount = 3
        Assert.Equal(3, master.ContToAdrTours.Single().Amount)
    End Sub

End Class
