Imports System.IO
Imports UI.MobileSync
Imports Xunit
Imports Mob = Api.SQLiteDB

Public Class UIMobileSyncTests

    ''' <summary>
    ''' The mobile DB viewer opens the chosen device file and shows its tables.
    ''' </summary>
    <Fact>
    Public Sub MobileDbViewer_ShowsTheTablesOfTheChosenFile()
        ' A unique file in the temp folder, so runs do not meet each other's files.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".db3")
        Dim tourKey = Guid.NewGuid()
        Try
            ' The Using block closes the database before the viewer opens the same file.
            Using db As New Mob.SQLiteDb(file)
                db.CreateTables()
                db.InsertOrReplace(New Mob.Tour With {.Key = tourKey, .TourCode = "V1"})
                db.Commit()
            End Using
            ' Setting the path makes the view model's manager open that file.
            Dim vm As New MobileDBViewerViewModel() With {.PathToSqLiteDB = file}
            Assert.Equal("V1", Assert.Single(vm.Manager.SQLiteDB.Tours).TourCode)
        Finally
            ' Releases the shared SQLite manager before the file is deleted, so later tests start
            ' without it.
            Mob.SqLiteDbManager.DestroyInstance()
            IO.File.Delete(file)
        End Try
    End Sub

End Class
