Imports Ixtelix.Core

''' <summary>
''' SQL for the number checks of the document parameters (DocParamExtensions). Values are
''' formatted with SqlSringHelper, since the statements are handed on as text. A date of
''' Nothing (no repetition period set) drops the date condition.
''' </summary>
Friend NotInheritable Class CreateFilterFunctions

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Key of a document that used the number since lastDay; no row when the number is free.
    ''' </summary>
    Friend Shared Function GetSelectDocHdrExistsNr(searchBy As DocSearchBy, number As String, lastDay As Date) As String
        Dim column = GetNumberColumn(searchBy)
        Return String.Concat("SELECT [Key] FROM [tblDocHdr] WHERE ", column, " = ",
                             SqlGetValueString(number, GetType(String)), GetDateCondition(lastDay))
    End Function

    ''' <summary>
    ''' Numbers used since lastDay that lie between startNbr and endNbr, one per row, as text.
    ''' </summary>
    Friend Shared Function GetSelectUsedNbrs(searchBy As DocSearchBy, lastDay As Date, startNbr As Integer, endNbr As Integer) As String
        Dim column = GetNumberColumn(searchBy)
        Return String.Concat("SELECT ", column, " FROM [tblDocHdr] WHERE ", column, " IS NOT NULL AND ",
                             "CAST(", column, " AS INT) BETWEEN ", SqlGetValueString(startNbr, GetType(Integer)),
                             " AND ", SqlGetValueString(endNbr, GetType(Integer)), GetDateCondition(lastDay))
    End Function

    Private Shared Function GetNumberColumn(searchBy As DocSearchBy) As String
        Select Case searchBy
            Case DocSearchBy.DocNbr : Return "[DocNr]"
            Case DocSearchBy.InvNbr : Return "[InvNbr]"
            Case DocSearchBy.AccNbr : Return "[AccNbr]"
            Case Else : Throw New InvalidOperationException("Invalid search Type.")
        End Select
    End Function

    Private Shared Function GetDateCondition(lastDay As Date) As String
        If lastDay = Nothing Then Return ""
        Return " AND [CreationDate] >= " & SqlGetValueString(lastDay, GetType(Date))
    End Function

End Class
