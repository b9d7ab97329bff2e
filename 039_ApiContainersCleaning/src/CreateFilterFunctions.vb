Imports Gallanix.Dal
Imports Ixtelix.Core

''' <summary>
''' Filter texts and statements for the container and cleaning tables, with the values written
''' as SQL literals by the code's own quoting helper.
''' </summary>
Friend Module CreateFilterFunctions

    ''' <summary>
    ''' Containers in force on the day of curDate: not deleted, valid from that day at the latest
    ''' and valid to that day at least.
    ''' </summary>
    Friend Function CreateValidToFilter(curDate As Date) As String
        Return String.Format("([IsDeleted] = 0) AND ([ValidFrom] < {0}) AND ([ValidTo] >= {1})",
                             SqlSringHelper.SqlGetValueString(curDate.Date.AddDays(1), GetType(Date)),
                             SqlSringHelper.SqlGetValueString(curDate.Date, GetType(Date)))
    End Function

    ''' <summary>
    ''' The containers of one tour address in force on the day of curDate.
    ''' </summary>
    Friend Function CreateValidToFilter(tourAdrKey As Guid, curDate As Date) As String
        Return String.Format("([TourAdrKey] = {0}) AND {1}",
                             SqlSringHelper.SqlGetValueString(tourAdrKey, GetType(Guid)), CreateValidToFilter(curDate))
    End Function

    ''' <summary>
    ''' Statement that gives the address of a cleaning recorded with this scan ID on the day of
    ''' cleanedDate, or no row.
    ''' </summary>
    Friend Function GetExistScanId(cleanedDate As Date, scanId As String) As String
        Return GallanixDataSet.GetInstance.GetSqlStr("Cleaned", "GetByDateAndScanID", cleanedDate, scanId, Guid.Empty)
    End Function

End Module
