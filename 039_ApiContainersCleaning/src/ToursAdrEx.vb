' Checks whether a scan id is already used by container-to-tour assignment rows, either across all
' non-mirror rows or within one tour address. Each lookup creates a fresh ContToAdrTours with
' loading suppressed, then calls Select with a filter string built here, so the query runs through
' Select rather than over the rows already in this list. The Exists variants dispose that
' temporary list and only report whether it has rows. A null or whitespace scan id short-circuits
' to Nothing or False without querying.
Imports System.Text
Imports Ixtelix.Data
Imports Api.Parts
Imports Api.Address

#Region "ContToAdrTours"

Partial Public Class ContToAdrTours

    ''' <summary>
    ''' Returns a new list that the caller owns and must dispose, or Nothing for a blank scanId.
    ''' Omitting excludeKey leaves it Guid.Empty, which drops the key clause from the filter.
    ''' </summary>
    Public Function FindByScanId(scanId As String, Optional excludeKey As Guid = Nothing) As ContToAdrTours
        If String.IsNullOrWhiteSpace(scanId) Then Return Nothing
        Dim list As New ContToAdrTours(Me.Manager, True)
        list.Select(CreateScanIdFilter(scanId, excludeKey))
        Return list
    End Function

    Private Shared Function CreateScanIdFilter(scanId As String, excludeKey As Guid) As String
        Dim result As New StringBuilder
        result.Append("([ScanId]")
        result.Append(" = '")
        ' Doubling single quotes keeps the value inside the literal, so A'B becomes 'A''B'.
        result.Append(scanId.Replace("'", "''"))
        result.Append("')")
        If excludeKey <> Nothing Then
            result.Append(" AND ")
            result.Append("([Key]")
            result.Append(" <> '")
            result.Append(excludeKey)
            result.Append("')")
        End If
        result.Append(" AND ")
        ' Restricts matches to rows with no mirror, so mirrored copies never count as duplicates
        ' here.
        result.Append("([MirrorKey] IS NULL OR [MirrorKey] = '" & Guid.Empty.ToString() & "')")
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Prüft, ob die ScanId in der Tabelle vorhanden ist.
    ''' </summary>
    ''' <param name="excludeKey">
    ''' Eine optional mitgegebene Autload Stammdatenid, 
    ''' deren Id nicht beachtet werden soll, falls es 
    ''' das Grid Eintrag ist dessen Code geändert wird.
    ''' </param>
    Friend Function Exists(scanId As String, Optional excludeKey As Guid = Nothing) As Boolean
        If String.IsNullOrWhiteSpace(scanId) Then Return False
        Using list As ContToAdrTours = Me.FindByScanId(scanId, excludeKey)
            If list Is Nothing Then Return False
            If list.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Unlike Exists, this checks within one tour address, does not filter on MirrorKey and always
    ''' adds the key exclusion.
    ''' </summary>
    Friend Function ExistsInTourAdr(scanId As String, tourAdrKey As Guid, excludeKey As Guid) As Boolean
        If String.IsNullOrWhiteSpace(scanId) Then Return False
        Using list As ContToAdrTours = Me.FindByScanIdInTourAdr(scanId, tourAdrKey, excludeKey)
            If list Is Nothing Then Return False
            If list.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    Public Function FindByScanIdInTourAdr(scanId As String, tourAdrKey As Guid, excludeKey As Guid) As ContToAdrTours
        If String.IsNullOrWhiteSpace(scanId) Then Return Nothing
        Dim list As New ContToAdrTours(Me.Manager, True)
        list.Select(CreateScanIdInTourAdrFilter(scanId, tourAdrKey, excludeKey))
        Return list
    End Function

    Private Shared Function CreateScanIdInTourAdrFilter(scanId As String, tourAdrKey As Guid, excludeKey As Guid) As String
        Dim result As New StringBuilder
        result.Append("([ScanId]")
        result.Append(" = '")
        result.Append(scanId.Replace("'", "''"))
        result.Append("')")
        result.Append(" AND ")
        result.Append("([TourAdrKey]")
        result.Append(" = '")
        result.Append(tourAdrKey)
        result.Append("')")
        result.Append(" AND ")
        result.Append("([Key]")
        result.Append(" <> '")
        result.Append(excludeKey)
        result.Append("')")
        Return result.ToString()
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

End Class

#End Region

#Region "Tours"

Partial Public Class Tours

End Class

#End Region
