Imports System.IO
Imports Api.SQLiteDB
Imports Xunit

Public Class ApiSQLiteDBTests

    <Fact>
    Public Sub DeviceFile_KeepsSettingsAndStopsOfATour()
        ' Each run gets its own file in the temp folder under a fresh GUID, so IsNewDB is true on
        ' the first open and no two runs share a device database.
        Dim dbFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".db3")
        Dim tourKey = Guid.NewGuid()
        Try
            ' The first Using creates, fills and commits the file, then disposes it; the second
            ' Using opens the same file again, so everything asserted there had to be written to
            ' disk.
            Using db As New SQLiteDb(dbFile)
                Assert.True(db.IsNewDB)
                db.CreateTables()
                db.DeviceName = "Scanner1"
                db.CompanyNr = 3
                db.NoReplaceTimelimitLow = 15
                db.InsertOrReplace(New Tour With {.Key = tourKey, .TourCode = "T1"})
                ' The stops are inserted out of sort order and one of them is inactive, so the
                ' final assertion checks both the filter and the ordering.
                db.InsertOrReplace(New ToursAdr With {.Key = Guid.NewGuid(), .TourKey = tourKey, .IsActive = True, .SortOrder = 2, .Desc = "zwei"})
                db.InsertOrReplace(New ToursAdr With {.Key = Guid.NewGuid(), .TourKey = tourKey, .IsActive = False, .SortOrder = 0, .Desc = "aus"})
                db.InsertOrReplace(New ToursAdr With {.Key = Guid.NewGuid(), .TourKey = tourKey, .IsActive = True, .SortOrder = 1, .Desc = "eins"})
                db.Commit()
            End Using

            Using db As New SQLiteDb(dbFile)
                ' Settings are read back on opening; unset ones are stored with their defaults.
                Assert.Equal("Scanner1", db.DeviceName)
                Assert.Equal(3, db.CompanyNr)
                Assert.Equal(15, db.NoReplaceTimelimitLow)
                Assert.False(db.DataImported)
                Assert.Equal(10, db.Settings.Count)
                Assert.Equal("T1", Assert.Single(db.Tours).TourCode)
                ' Only active stops, in their sort order.
                Assert.Equal({"eins", "zwei"}, db.GetToursAdrs(tourKey).Select(Function(s) s.Desc))
            End Using
        Finally
            ' Runs even when an assertion fails, and only after both Using blocks have disposed
            ' their connections.
            File.Delete(dbFile)
        End Try
    End Sub

End Class
