Imports Api.TechnicalData
Imports Ixtelix.Core
Imports Ixtelix.Data
''' <summary>
''' Verwaltet die Fehlerkorrekturaufgaben.
''' </summary>
Public Class ErrorCorrectionTasksManager

    Private ReadOnly techDataMngr As TechnicalDataManager

    Public Sub New(techDataMngr As TechnicalDataManager)

        If techDataMngr Is Nothing Then Throw New ArgumentNullException(NameOf(techDataMngr))
        Me.techDataMngr = techDataMngr

    End Sub

    ''' <summary>
    ''' Erstellt die Aufgaben aus dem angegebenen Protokoll
    ''' </summary>
    ''' <param name="protokolKey">Der Key des Protokolls, welches die Ausgangsdaten enthält</param>
    ''' <returns>True, wenn die Aufgaben erstellt wurden, andernfalls false.</returns>
    Public Function CreateCorrectionTasks(protokolKey As Guid) As Boolean

        ' A Guid compared with Nothing is compared with Guid.Empty, so an empty key is rejected
        ' here.
        If protokolKey = Nothing Then Throw New ArgumentNullException(NameOf(protokolKey))

        Dim protokol = techDataMngr.Protocols.ItemByPk(protokolKey)
        Dim protDetailsCol As IEnumerable(Of ProtocolDetail) = protokol.ProtocolDetails
        Dim errCorrDetails As IEnumerable(Of ProtocolDetail) = protDetailsCol.Where(Function(itm) itm.ScanedObjItm IsNot Nothing AndAlso itm.LogLevel = DBLogLevel.Error)

        ' This order decides which detail of an item creates its task first and which Sort number
        ' each new task gets.
        Dim errCorrDetailsSorted As List(Of ProtocolDetail) = errCorrDetails.OrderBy(Function(itm) itm.ProtocolKey).ThenBy(Function(itm) itm.Sort).ToList

        ' With no error entries there is nothing to save, and this counts as success.
        If errCorrDetailsSorted.Count = 0 Then Return True

        ' Bei den Fehlerkorrekturaufgaben wird unterstellt, dass die gescanten ItemKey der TechDataSet zugeordnet werden können
        ' und in jeder Tour nur jedes Item einmal vorkommt. Folgende Erweiterung ist nicht ausgeschlossen
        ' - die mehrfache Erfassung ist als Seriennummer gekennzeichnet
        ' - ein Item wurde dennoch mehrfach erfasst

        Dim Sort As Integer
        For Each errCorrDetail As ProtocolDetail In errCorrDetailsSorted

            ' There is one task per tour and tour address. A missing address key is looked up with
            ' its default value.
            Dim existingTourTask As ErrorCorrectionTask = techDataMngr.ErrorCorrectionTasks.FindBy(errCorrDetail.ScanedObjItm.TourKey, errCorrDetail.ScanedObjItm.TourToAdrKey.GetValueOrDefault)
            If existingTourTask IsNot Nothing Then
                ' Only calendar days are compared. An older task is deleted and saved at once. On
                ' the same day nothing is removed, and the entry is handled by item key below.
                If existingTourTask.ScanedObjItm.DateEditedMobile.Date < errCorrDetail.ScanedObjItm.DateEditedMobile.Date Then
                    ' Älteren Fehlereintrag löschen und mit Erfassung des Datums aktualisieren (neuerer Eintrag)
                    existingTourTask.Delete()
                    existingTourTask.Save(False)
                ElseIf existingTourTask.ScanedObjItm.DateEditedMobile.Date > errCorrDetail.ScanedObjItm.DateEditedMobile.Date Then
                    ' neueren Fehler nicht beachten (ist bereits erfasst) soll hier nicht erfolgen
                    Continue For
                End If
            End If

            ' A task for the same scanned item gets the log text appended instead of a second
            ' task.
            If techDataMngr.ErrorCorrectionTasks.Exists(errCorrDetail.ScanedObjItmKey.GetValueOrDefault) Then
                Dim existingScanObjTdsItemTourTask As ErrorCorrectionTask = techDataMngr.ErrorCorrectionTasks.FindBy(errCorrDetail.ScanedObjItmKey.GetValueOrDefault)
                If existingScanObjTdsItemTourTask IsNot Nothing Then
                    If existingScanObjTdsItemTourTask.LogText.Length > 0 Then
                        existingScanObjTdsItemTourTask.LogText &= vbCrLf
                    End If
                    existingScanObjTdsItemTourTask.LogText &= errCorrDetail.LogText
                End If
            Else
                ' Sort counts only the tasks created in this call, starting at 1.
                Sort += 1
                Dim errCorrTask As New ErrorCorrectionTask With {.ProtocolKey = protokolKey, .LogText = errCorrDetail.LogText, .ScanedObjItmKey = errCorrDetail.ScanedObjItmKey, .Sort = Sort}
                techDataMngr.ErrorCorrectionTasks.Add(errCorrTask)
            End If

        Next

        ' Speichere alle Daten
        Dim ret As Boolean = techDataMngr.ErrorCorrectionTasks.Save(False)
        ' The collections are reset whatever the save returned. The result reports only the save.
        techDataMngr.ResetCollections(True)
        Return ret

    End Function

    ''' <summary>
    ''' Löscht alle Aufgaben of der Laptop-Datenbank
    ''' </summary>
    ''' <returns>True, wenn die Löschungen erfolgreich waren, ansonsten False</returns>
    Public Function DeleteAllTasks() As Boolean
        Return techDataMngr.ErrorCorrectionTasks.DeleteAll()
    End Function

End Class
