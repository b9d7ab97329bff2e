Imports Api.CrmDms
Imports Ixtelix.Data.Core
Imports UI.CrmDms
Imports Xunit

Public Class UICrmDmsTests

    ' Der CRM-Reiter des Adressfensters: die Notizen der Adresse, die neueste zuerst, der Anhang
    ' der gewählten Notiz und eine neue Notiz über die Liste (Neu-Knopf der Bearbeitungsleiste).
    <Fact>
    Public Sub CrmTab_ListsTheNotesOfTheAddressNewestFirst_ShowsTheAttachment_AndANewNoteGetsTheAddressPriorityAndDates()
        TestDb.CreateTables("tblAddresses", "tblCustomerNotes", "tblDmsStore", "tblNotePrio")
        Dim app As New Api.Application()
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        Dim adr = app.AddressManager.Addresses.AddNew()
        Dim notes = app.CrmDmsManager.CustomerNotes
        For Each entry In {(adr.Key, "alt", -2), (Guid.NewGuid(), "fremd", 0), (adr.Key, "neu", -1)}
            Dim note As CustomerNote = notes.AddNew()
            note.AdrKey = entry.Item1
            note.Notes = entry.Item2
            note.CreateDate = Date.Today.AddDays(entry.Item3)
        Next
        Assert.True(notes.Save(False))
        Dim withFile = notes.Single(Function(n) n.Notes = "alt")
        Dim file As DmsFile = withFile.DmsStore.AddNew()
        file.DmsObjName = "brief.txt"
        Assert.True(file.Save(False))

        Dim vm As New CrmDmsViewModel(app)
        Assert.Null(vm.CustomerNotes)
        vm.CurrentAddress = adr
        Assert.Equal({"neu", "alt"}, vm.CustomerNotes.Select(Function(n) n.Notes).ToArray())
        vm.SelCustomerNote = vm.CustomerNotes.Last()
        Assert.True(vm.ShowFileIcon)
        Assert.Equal("brief.txt", vm.DmsFile.DmsObjName)
        vm.SelCustomerNote = vm.CustomerNotes.First()
        Assert.False(vm.ShowFileIcon)

        Dim added As CustomerNote = vm.CustomerNotes.AddNew()
        Assert.Equal(adr.Key, added.AdrKey)
        Assert.NotEqual(Date.MinValue, added.CreateDate)

        ' Neu-Knopf: die Leiste fügt die Notiz wie das Raster an und wählt sie, dann gibt ihr
        ' SetAdrKey (NewButtonClick) die Adresse, die Standardpriorität und das heutige Datum.
        Dim prio As NotePrio = app.CrmDmsManager.NotePrios.AddNew()
        prio.IsDefault = True
        prio.NoteOrCrm = PriorityType.Note
        Assert.True(prio.Save(False), prio.Error)
        Dim fromBar As New CustomerNote
        DirectCast(vm.CustomerNotes, IList).Add(fromBar)
        vm.SelCustomerNote = fromBar
        vm.SetAdrKey()
        Assert.Equal(adr.Key, fromBar.AdrKey)
        Assert.Equal(prio.Key, fromBar.NotePrioKey)
        Assert.Equal(Date.Today, fromBar.DateAsValid.Value)
        Assert.Equal(Date.Today, fromBar.DateValidUntil.Value)
    End Sub

End Class
