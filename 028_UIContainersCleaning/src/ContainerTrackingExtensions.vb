' Helpers for the container-cleaning screen. One finds the active tour address that links a given
' address to a given tour. The other asks the database whether a cleaning entry with the same scan
' ID already exists for a date, and warns the user in a message box if it does.
Imports System.Windows
Imports Api.ContainersCleaning
Imports Gallanix.Dal

Friend Module ContainerTrackingExtensions

    ''' <summary>
    ''' Extension on Tour that returns the first active tour address matching both keys. It returns
    ''' Nothing when either key is Guid.Empty or when no active entry matches.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Friend Function GetToursAdr(tour As Tour, adrKey As Guid, tourKey As Guid) As ToursAdr

        If tour Is Nothing Then
            Throw New ArgumentNullException(NameOf(tour))
        End If

        '---------------------------------------------
        '--- get ToursAdr
        '---------------------------------------------
        If adrKey = Guid.Empty Then
            Return Nothing
        End If

        If tourKey = Guid.Empty Then
            Return Nothing
        End If

        Return (From dm In tour.ToursAdrs Where dm.IsActive AndAlso dm.TourKey = tourKey AndAlso dm.AdrKey = adrKey).FirstOrDefault

    End Function

    ''' <summary>
    ''' Returns True when the database already holds an entry with this scan ID for the given date,
    ''' after showing the user a warning. A null or empty scan ID returns False without running the
    ''' query.
    ''' </summary>
    Friend Function ExistWithSameScanID(ScanID As String, cleanedDate As DateTime) As Boolean

        '--- leer? dan keine Abfrage
        If String.IsNullOrEmpty(ScanID) Then
            Return False
        End If

        Dim existSameScanId As Object = GallanixDataSet.GetInstance.ExecuteScalar(Api.ContainersCleaning.CreateFilterFunctions.GetExistScanId(cleanedDate, ScanID))
        ' No row or a DBNull from the scalar query means there is no duplicate.
        If existSameScanId Is Nothing OrElse DBNull.Value.Equals(existSameScanId) Then
            Return False
        End If

        '--- existiert schon ein Eintrag im angegebenen Zeitraum mit der gleichen ScanID
        MessageBox.Show(String.Format(ContainersCleaningStrings.MsgExistWithSameScanID, ScanID, cleanedDate.ToShortDateString), ContainersCleaningStrings.TitleExistWithSameScanID, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return True

    End Function

End Module
