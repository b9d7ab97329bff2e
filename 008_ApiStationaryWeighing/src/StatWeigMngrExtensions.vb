' Adds an extension check to StationaryWeighingManager that asks whether a weighing number already
' exists in tblWeighingData for the manager's company. ExistsWeighingNbr builds its query with
' CreateSqlString and runs it through the shared GallanixDataSet instance.
Imports System.Text
Imports Gallanix.Dal

Module StatWeigMngrExtensions
    ''' <summary>
    ''' Checks to see if weighing number is already in table.
    ''' </summary>
    ''' <returns>Returns True if weighing number is found in table.</returns>
    <System.Runtime.CompilerServices.Extension>
    Friend Function ExistsWeighingNbr(mngr As StationaryWeighingManager, rcptNr As Integer) As Boolean
        If mngr Is Nothing Then Return False
        Dim result As Object = GallanixDataSet.GetInstance.ExecuteScalar(CreateSqlString(mngr, rcptNr))
        ' Any scalar other than Nothing or DBNull counts as found.
        If result Is Nothing OrElse DBNull.Value.Equals(result) Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function CreateSqlString(mngr As StationaryWeighingManager, nbr As Integer) As String
        If mngr Is Nothing Then Throw New ArgumentNullException("invMngr")
        Dim sb As New StringBuilder
        sb.Append("SELECT ISNULL([WeightID1], '') AS [WeightID1]")
        sb.Append(" FROM [tblWeighingData]")
        sb.Append(" WHERE ")
        ' The query filters on the manager's CompanyNr and compares WeightID1 with the number as
        ' quoted text.
        sb.Append(String.Format(" ([CompanyNr] = {0})", mngr.CompanyNr))
        sb.Append(" AND (")
        sb.Append("[WeightID1]")
        sb.Append(" = '")
        sb.Append(nbr)
        sb.Append("')")
        Return sb.ToString
    End Function

End Module
