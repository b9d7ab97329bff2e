' Caches a scanned-object list in the manager, keyed by date range and creator, and rebuilds it
' when any of the three arguments changes. A reset method drops this list together with the plain
' scanned-object cache.
Option Explicit On
Option Infer Off
Option Strict On

Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Ixtelix.ReportServer.Api
Imports Gallanix.Dal

Partial Public Class TechnicalDataManager

    ''' <summary>
    ''' These fields hold the last arguments seen and start as DateTime.MinValue and Nothing; VB
    ''' string comparison treats Nothing like an empty string.
    ''' </summary>
    Private lastDateFromSOI As DateTime
    Private lastDateToSOI As DateTime
    Private lastCreatorSOI As String
    Public ReadOnly Property ScanedObjectItemsByDateAndCreator (ByVal dateFrom As DateTime, ByVal dateTo as DateTime, creator As String) As ScanedObjectItems
        Get
            ' A change in any argument discards the cache without a changed event, and the Nothing
            ' check below then builds a new list for the current values.
            If dateFrom <> lastDateFromSOI Then
                lastDateFromSOI = dateFrom
                RemoveCollection ("ScanedObjectItemsByDateRange", False)
            End If
            If dateTo <> lastDateToSOI Then
                lastDateToSOI = dateTo
                RemoveCollection ("ScanedObjectItemsByDateRange", False)
            End If
            If creator <> lastCreatorSOI Then
                lastCreatorSOI = creator
                RemoveCollection ("ScanedObjectItemsByDateRange", False)
            End If

            If GetCollection ("ScanedObjectItemsByDateRange") Is Nothing Then
                SetCollection ("ScanedObjectItemsByDateRange", new ScanedObjectItems(Me, dateFrom, dateTo, creator))
            End If

            Return CType(GetCollection ("ScanedObjectItemsByDateRange"), ScanedObjectItems)
        End Get
    End Property

    ''' <summary>
    ''' The flag is passed to both removals, so the caller decides whether listeners hear about both
    ''' caches being dropped.
    ''' </summary>
    Friend Sub ResetScanedObjectItems (ByVal raiseChangedEvent As Boolean)
        RemoveCollection ("ScanedObjectItemsByDateRange", raiseChangedEvent)
        RemoveCollection ("ScanedObjectItems", raiseChangedEvent)
    End Sub
End Class
