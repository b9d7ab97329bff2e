Imports Api.CrmDms
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiCrmDmsTests

    Private Shared tablesCreated As Boolean
    Private ReadOnly DS As GallanixDataSet = GallanixDataSet.GetInstance

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblCustomerNotes", "tblDmsStore", "tblNotePrio")
            tablesCreated = True
        End If
        ' The connection is switched only when the shared data set points elsewhere.
        If DS.ConnectionString <> TestDb.ConnStr Then Assert.True(New CrmDmsManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    ' Wartet auf die Spalten DmsObj/DmsIcon von tblDmsStore im Schema (050) und darauf, dass
    ' WriteBinaryData (047) bei einem gespeicherten Datensatz sofort schreibt.
    <Fact>
    Public Sub NoteWithAttachment_IsSavedAndItsFileReadBack()
        ' A fresh address key picks this note out of any notes saved by other tests.
        Dim adrKey = Guid.NewGuid()
        Dim mgr As New CrmDmsManager(Nothing)
        Dim note As CustomerNote = mgr.CustomerNotes.AddNew()
        note.AdrKey = adrKey
        note.Notes = "Rückruf"
        note.CreateDate = Date.Now
        ' The note is saved before the attachment is added, and the attachment is saved before its
        ' bytes are written.
        Assert.True(note.Save(False))

        ' Die Schritte von DmsFileHelper.DmsFileFromPath (005).
        Dim file As DmsFile = note.DmsStore.AddNew()
        file.DmsObjName = "brief.txt"
        Assert.True(file.Save(False))
        Assert.True(file.DmsObjWrite({1, 2, 3, 250}))
        Assert.True(note.Save(False))
        ' After the note is saved again, DmsFileName reports the attachment's name.
        Assert.Equal("brief.txt", note.DmsFileName)

        Dim notes = New CrmDmsManager(Nothing).CustomerNotes
        ' A new manager reads the note, so its text, file name and bytes all come from the
        ' database.
        Dim read = notes.Single(Function(n) n.AdrKey = adrKey)
        Assert.Equal("Rückruf", read.Notes)
        Assert.Equal("brief.txt", read.DmsStore.Single().DmsObjName)
        Assert.Equal(New Byte() {1, 2, 3, 250}, read.DmsStore.Single().DmsObjRead())
    End Sub

    <Fact>
    Public Sub NotePrio_KeepsOneDefaultPerScope()
        Dim mgr As New CrmDmsManager(Nothing)
        Dim first As NotePrio = mgr.NotePrios.AddNew()
        first.NoteOrCrm = PriorityType.Note
        first.IsDefault = True
        Dim crm As NotePrio = mgr.NotePrios.AddNew()
        crm.NoteOrCrm = PriorityType.Crm
        crm.IsDefault = True
        Dim second As NotePrio = mgr.NotePrios.AddNew()
        second.NoteOrCrm = PriorityType.Note
        second.IsDefault = True
        ' Marking the second Note priority as default clears the first, while the Crm default
        ' stays, so each scope keeps one default; none of them is saved.
        Assert.False(first.IsDefault)
        Assert.True(crm.IsDefault)
        Assert.True(second.IsDefault)
    End Sub

End Class
