Imports Ixtelix.Core

''' <summary>
''' Variable names map to values. The methods below only overwrite entries whose keys already exist,
''' so adding keys is left to the inherited dictionary members, which compare keys case-sensitively
''' by default.
''' </summary>
Public Class Variables
  Inherits System.Collections.Generic.Dictionary(Of String, Object)

  ''' <summary>
  ''' Only names that start with "@" and already exist are updated. Update never adds a variable,
  ''' and returns False in every other case.
  ''' </summary>
  Public Function Update(name As String, value As Object) As Boolean
    'Wird die Variable gefunden wird deren Wert aktualisiert,
    'andernfalls false zurück geliefert.

    If String.IsNullOrWhiteSpace(name) Then Return False

    Dim retval As Boolean = False

    ' Both tests must pass. Update("Yesterday", v) returns False even if that exact key exists,
    ' and Update("@Yesterday", v) returns False until "@Yesterday" has been added.
    If name.StartsWith("@") AndAlso ContainsKey(name) Then
      Item(name) = value
      retval = True
    End If

    Return retval
  End Function

  ''' <summary>
  ''' Converts the enum to its "@"-prefixed name, so the same prefix and existence rules apply.
  ''' </summary>
  Public Function Update(name As Api.RptVariables, value As Object) As Boolean
    Return Update(name.GetRptVariableName, value)
  End Function

  ''' <summary>
  ''' Recomputes date variables relative to today, but only for keys already present. A missing key
  ''' is skipped rather than added, and entries with other names keep their values.
  ''' </summary>
  Public Sub RefreshVariables()
    Dim valDate As Date = Date.Today
    If ContainsKey("@ActualDate") Then Item("@ActualDate") = Date.Today

    ' Yesterday is today minus one day.
    If ContainsKey("@Yesterday") Then Item("@Yesterday") = Date.Today.AddDays(-1)

    ' The last-7 and last-30 begin dates are valDate minus 7 and minus 30 days.
    If ContainsKey("@BeginDateLast7Days") Then Item("@BeginDateLast7Days") = valDate.AddDays(-7)
    If ContainsKey("@BeginDateLast30Days") Then Item("@BeginDateLast30Days") = valDate.AddDays(-30)

    ' Each begin/end pair below is computed from the same valDate, so both ends of every pair
    ' refer to the same base day.
    If ContainsKey("@BeginActualWeek") Then Item("@BeginActualWeek") = valDate.GetWeekBeginDate
    If ContainsKey("@EndActualWeek") Then Item("@EndActualWeek") = valDate.GetWeekEndDate

    If ContainsKey("@BeginLastWeek") Then Item("@BeginLastWeek") = valDate.GetLastWeekBeginDate
    If ContainsKey("@EndLastWeek") Then Item("@EndLastWeek") = valDate.GetLastWeekEndDate

    If ContainsKey("@BegMonth") Then Item("@BegMonth") = valDate.GetMonthBeginDate
    If ContainsKey("@EndMonth") Then Item("@EndMonth") = valDate.GetMonthEndDate

    If ContainsKey("@BeginLastMonth") Then Item("@BeginLastMonth") = valDate.GetLastMonthBeginDate
    If ContainsKey("@EndLastMonth") Then Item("@EndLastMonth") = valDate.GetLastMonthEndDate

    If ContainsKey("@BegQtr") Then Item("@BegQtr") = valDate.GetQuarterBeginDate
    If ContainsKey("@EndQtr") Then Item("@EndQtr") = valDate.GetQuarterEndDate

    If ContainsKey("@BeginLastQuarter") Then Item("@BeginLastQuarter") = valDate.GetLastQuarterBeginDate
    If ContainsKey("@EndLastQuarter") Then Item("@EndLastQuarter") = valDate.GetLastQuarterEndDate

    If ContainsKey("@BegTrim") Then Item("@BegTrim") = valDate.GetTrimesterBeginDate
    If ContainsKey("@EndTrim") Then Item("@EndTrim") = valDate.GetTrimesterEndDate

    If ContainsKey("@BeginLastTrim") Then Item("@BeginLastTrim") = valDate.GetLastTrimesterBeginDate
    If ContainsKey("@EndLastTrim") Then Item("@EndLastTrim") = valDate.GetLastTrimesterEndDate

    If ContainsKey("@BegSem") Then Item("@BegSem") = valDate.GetSemesterBeginDate
    If ContainsKey("@EndSem") Then Item("@EndSem") = valDate.GetSemesterEndDate

    If ContainsKey("@BeginLastSem") Then Item("@BeginLastSem") = valDate.GetLastSemesterBeginDate
    If ContainsKey("@EndLastSem") Then Item("@EndLastSem") = valDate.GetLastSemesterEndDate
  End Sub

End Class
