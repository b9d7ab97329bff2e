Imports Api.ContainersCleaning
Imports Ixtelix.Data.Core
Imports UI.ContainersCleaning
Imports Xunit

Public Class UIContainersCleaningTests

    ''' <summary>
    ''' Shared, so the eight tables are created once for the whole class and not before every test.
    ''' </summary>
    Private Shared tablesCreated As Boolean
    Private ReadOnly App As New Api.Application()

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblTours", "tblTourTypes", "tblTourToAdr", "tblContToAdrTour", "tblCleaned", "tblAddresses", "tblContacts", "tblObjectItems")
            tablesCreated = True
        End If
        Assert.True(App.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    ''' <summary>
    ''' Saves a new tour with the given code and one active stop at the address, so that view models
    ''' reading from the database see both.
    ''' </summary>
    Private Function NewStop(adr As Api.Address.Address, code As String) As ToursAdr
        Dim tour As Tour = App.ContainersCleaningManager.Tours.AddNew()
        tour.TourCode = code
        Assert.True(tour.Save(False), tour.Error)
        Dim stp As ToursAdr = tour.ToursAdrs.AddNew()
        stp.AdrKey = adr.Key
        stp.IsActive = True
        Assert.True(stp.Save(False), stp.Error)
        Return stp
    End Function

    ''' <summary>
    ''' The address tours tab offers as mirror targets the address's other tours that do not yet hold
    ''' a mirror of the selected container (behind the placeholder at index 0).
    ''' </summary>
    <Fact>
    Public Sub AddressTours_OfferTheOtherToursWithoutAMirrorOfTheContainer()
        Dim adr As Api.Address.Address = App.AddressManager.Addresses.AddNew()
        adr.Name1 = "Spiegelweg"
        Assert.True(adr.Save(False), adr.Error)
        Dim home = NewStop(adr, "H1")
        Dim other = NewStop(adr, "H2")
        ' The container runs from a month ago to 2099, so it is valid today.
        Dim cont As ContToAdrTour = home.ContToAdrTours.AddNew()
        cont.ContTypeKey = Guid.NewGuid()
        cont.Amount = 1
        cont.ValidFrom = Date.Today.AddMonths(-1)
        cont.ValidTo = New Date(2099, 12, 31)
        Assert.True(cont.Save(False), cont.Error)

        Dim vm As New AddressToursViewModel(App) With {.CurrentAddress = adr}
        ' Picks the stop of tour H1 from the stops the view model loaded for the address.
        vm.SelectedToursAdr = vm.ToursAdrs.Single(Function(s) s.Key = home.Key)
        vm.SelectedContainer = vm.SelectedToursAdr.ContToAdrTours.Single()
        Assert.True(vm.IsEnabledToursComboBox)
        ' Index 0 is the placeholder. Behind it stands only H2, because H1 is the container's own
        ' tour.
        Assert.Equal({other.Key}, vm.ToursComboBox.Skip(1).Select(Function(s) s.Key).ToArray())

        ' Once the container has its mirror there, that tour is no longer offered.
        cont.CreateMirror(other)
        vm = New AddressToursViewModel(App) With {.CurrentAddress = adr}
        vm.SelectedToursAdr = vm.ToursAdrs.Single(Function(s) s.Key = home.Key)
        vm.SelectedContainer = vm.SelectedToursAdr.ContToAdrTours.Single(Function(c) c.Key = cont.Key)
        Assert.False(vm.IsEnabledToursComboBox)
        ' Only the placeholder remains, and the combo box is disabled.
        Assert.Equal(1, vm.ToursComboBox.Count)
    End Sub

End Class
