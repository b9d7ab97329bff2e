Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Period boundaries are built from the calendar date. Month, two-month, quarter, four-month,
''' half-year and year results are midnight of the first or last day with Kind Unspecified. So a
''' test such as d &lt;= GetMonthEndDate(d) fails for any time after 00:00 on the last day. Week
''' results keep the time of day and Kind of the input. Previous and next periods are always found
''' by stepping one day across a boundary of the current period, so they always join up with it.
''' </summary>
Public Module DateExtensions
    ''' <summary>
    ''' Ermittelt das Anfangsdatum der Woche.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetWeekBeginDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        Dim curDayOfWeek, offSetDays As Integer

        curDayOfWeek = CInt(curDate.DayOfWeek)
        ' offSetDays always lies between -6 and 0, so the result is the latest weekStartsAt day on
        ' or before curDate. DayOfWeek runs from Sunday = 0 to Saturday = 6. Example with Monday
        ' (1): Wednesday (3) gives 1 - 3 = -2. Sunday (0) is below 1, so it gives 1 - (7 + 0) =
        ' -6, the Monday before.
        offSetDays = weekStartsAt - CInt(IIf(curDayOfWeek < weekStartsAt, 7 + curDayOfWeek, curDayOfWeek))
        If offSetDays = 0 Then Return curDate

        Return curDate.AddDays(offSetDays)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum der Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetWeekBeginDate(curDate As DateTime) As DateTime
        Return GetWeekBeginDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der Woche.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetWeekEndDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        ' This is six days after the begin date at the same time of day, not the end of that day.
        Return GetWeekBeginDate(curDate, weekStartsAt).AddDays(6)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetWeekEndDate(curDate As DateTime) As DateTime
        Return GetWeekEndDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum der letzten Woche.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastWeekBeginDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        ' Counting back from the previous week's end keeps both methods in agreement for any
        ' weekStartsAt.
        Return GetLastWeekEndDate(curDate, weekStartsAt).AddDays(-6)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum der letzten Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastWeekBeginDate(curDate As DateTime) As DateTime
        Return GetLastWeekBeginDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der letzten Woche.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastWeekEndDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        ' The day before this week's begin, so any weekStartsAt works.
        Return GetWeekBeginDate(curDate, weekStartsAt).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der letzten Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastWeekEndDate(curDate As DateTime) As DateTime
        Return GetLastWeekEndDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum der nächsten Woche.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextWeekBeginDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        Return GetWeekEndDate(curDate, weekStartsAt).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum der nächsten Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextWeekBeginDate(curDate As DateTime) As DateTime
        Return GetNextWeekBeginDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der nächsten Woche.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextWeekEndDate(curDate As DateTime, weekStartsAt As DayOfWeek) As DateTime
        ' weekStartsAt is passed again so a custom week start is kept for the following week.
        Return GetWeekEndDate(GetNextWeekBeginDate(curDate, weekStartsAt), weekStartsAt)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum der nächsten Woche. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextWeekEndDate(curDate As DateTime) As DateTime
        Return GetNextWeekEndDate(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt die Wochennummer.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetWeekOfYear(curDate As DateTime, weekStartsAt As DayOfWeek) As Integer
        Dim intWeekOfYear As Integer
        ' FirstFourDayWeek makes week 1 the first week with at least four days in the new year, so
        ' results run from 1 to 53. The calendar comes from the current thread culture.
        intWeekOfYear = System.Globalization.CultureInfo.CurrentCulture.Calendar.GetWeekOfYear(curDate, Globalization.CalendarWeekRule.FirstFourDayWeek, weekStartsAt)
        Return intWeekOfYear
    End Function

    ''' <summary>
    ''' Ermittelt die Wochennummer. Wochenanfang ist immer Montag.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetWeekOfYear(curDate As DateTime) As Integer
        Return GetWeekOfYear(curDate, DayOfWeek.Monday)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetMonthBeginDate(curDate As DateTime) As DateTime
        Return New DateTime(curDate.Year, curDate.Month, 1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetMonthEndDate(curDate As DateTime) As DateTime
        ' AddMonths clamps the day, for example Jan 31 2024 becomes Feb 29. Taking day 1 of that
        ' month and subtracting one day gives Jan 31. December carries into the next year. Any
        ' date in December 9999 throws ArgumentOutOfRangeException.
        Dim dtmCurDate As DateTime = curDate.AddMonths(1)
        Dim dtmNextMonth As DateTime

        dtmNextMonth = New DateTime(dtmCurDate.Year, dtmCurDate.Month, 1)
        Return dtmNextMonth.AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastMonthBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastMonthBeginDate As DateTime

        ' The previous month's last day always lies in that month, so its first day is the wanted
        ' begin. Example: Mar 15 2024 gives Feb 29, then Feb 1.
        dtmLastMonthBeginDate = GetLastMonthEndDate(curDate)
        Return GetMonthBeginDate(dtmLastMonthBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastMonthEndDate(curDate As DateTime) As DateTime
        Dim dtmLastMonthEndDate As DateTime

        ' For January this gives Dec 31 of the previous year.
        dtmLastMonthEndDate = GetMonthBeginDate(curDate).AddDays(-1)
        Return dtmLastMonthEndDate
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextMonthBeginDate(curDate As DateTime) As DateTime
        Return GetMonthEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Monats.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextMonthEndDate(curDate As DateTime) As DateTime
        Return GetMonthEndDate(GetNextMonthBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Ermittelt das Halbtrimester des Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetHalfTrimester(curDate As DateTime) As Integer
        ' Two-month blocks: months 1–2 give 1, 3–4 give 2, and so on up to 11–12, which give 6.
        Return (curDate.Month + 1) \ 2
    End Function

    ''' <summary>
    ''' Ermittelt das Halbtrimester des Finanzjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFinancialHalfTrimester(curDate As DateTime) As Integer
        ' Shifted back two months, so March–April gives 1 and January–February gives 6. Only the
        ' number is shifted; the begin and end methods use calendar blocks.
        Return (curDate.AddMonths(-2).Month + 1) \ 2
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Halbtrimester.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetHalfTrimesterBeginDate(curDate As DateTime) As DateTime
        Dim halboTrimester As HalfTrimesterInfo = New HalfTrimesterInfo(GetHalfTrimester(curDate), curDate.Year)
        Return halboTrimester.BeginDate
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Halbtrimester.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetHalfTrimesterEndDate(curDate As DateTime) As DateTime
        Dim halbesTrimester As HalfTrimesterInfo = New HalfTrimesterInfo(GetHalfTrimester(curDate), curDate.Year)
        Return halbesTrimester.EndDate
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Halbtrimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastHalfTrimesterBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastHalbTrimesterBeginDate As DateTime

        ' Last day of the previous block, then that block's first day. Example: Mar 10 gives Feb
        ' 28 or 29, then Jan 1.
        dtmLastHalbTrimesterBeginDate = GetLastHalfTrimesterEndDate(curDate)
        Return GetHalfTrimesterBeginDate(dtmLastHalbTrimesterBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Halbtrimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastHalfTrimesterEndDate(curDate As DateTime) As DateTime
        Return GetHalfTrimesterBeginDate(curDate).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Halbtrimester.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextHalfTrimesterBeginDate(curDate As DateTime) As DateTime
        Return GetHalfTrimesterEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Halbtrimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextHalfTrimesterEndDate(curDate As DateTime) As DateTime
        Return GetHalfTrimesterEndDate(GetNextHalfTrimesterBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Ermittelt das Quartal des Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetQuarter(curDate As DateTime) As Integer
        ' Months 1–3 give 1, 4–6 give 2, 7–9 give 3 and 10–12 give 4.
        Return (curDate.Month + 2) \ 3
    End Function

    ''' <summary>
    ''' Ermittelt das Quartal des Finanzjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFinancialQuarter(curDate As DateTime) As Integer
        ' Shifted back three months, so April–June gives 1 and January–March gives 4.
        Return (curDate.AddMonths(-3).Month + 2) \ 3
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetQuarterBeginDate(curDate As DateTime) As DateTime
        Dim quartal As QuarterInfo = New QuarterInfo(GetQuarter(curDate), curDate.Year)
        Return quartal.BeginDate
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetQuarterEndDate(curDate As DateTime) As DateTime
        Dim quartal As QuarterInfo = New QuarterInfo(GetQuarter(curDate), curDate.Year)
        Return quartal.EndDate
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastQuarterBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastQuarterBeginDate As DateTime

        dtmLastQuarterBeginDate = GetLastQuarterEndDate(curDate)
        Return GetQuarterBeginDate(dtmLastQuarterBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastQuarterEndDate(curDate As DateTime) As DateTime
        Return GetQuarterBeginDate(curDate).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextQuarterBeginDate(curDate As DateTime) As DateTime
        Return GetQuarterEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Quartals.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextQuarterEndDate(curDate As DateTime) As DateTime
        Return GetQuarterEndDate(GetNextQuarterBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Ermittelt das Trimester des Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetTrimester(curDate As DateTime) As Integer
        ' Months 1–4 give 1, 5–8 give 2 and 9–12 give 3.
        Return (curDate.Month + 3) \ 4
    End Function

    ''' <summary>
    ''' Ermittelt das Trimester des Finanzjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetFinancialTrimester(curDate As DateTime) As Integer
        ' Shifted back four months, so May–August gives 1 and January–April gives 3.
        Return (curDate.AddMonths(-4).Month + 3) \ 4
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Trimester.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetTrimesterBeginDate(curDate As DateTime) As DateTime
        Dim trimester As TrimesterInfo = New TrimesterInfo(GetTrimester(curDate), curDate.Year)
        Return trimester.BeginDate
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Trimester.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetTrimesterEndDate(curDate As DateTime) As DateTime
        Dim trimester As TrimesterInfo = New TrimesterInfo(GetTrimester(curDate), curDate.Year)
        Return trimester.EndDate
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Trimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastTrimesterBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastTrimesterBeginDate As DateTime

        dtmLastTrimesterBeginDate = GetLastTrimesterEndDate(curDate)
        Return GetTrimesterBeginDate(dtmLastTrimesterBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Trimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastTrimesterEndDate(curDate As DateTime) As DateTime
        Return GetTrimesterBeginDate(curDate).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Trimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextTrimesterBeginDate(curDate As DateTime) As DateTime
        Return GetTrimesterEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Trimesters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextTrimesterEndDate(curDate As DateTime) As DateTime
        Return GetTrimesterEndDate(GetNextTrimesterBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetSemesterBeginDate(curDate As DateTime) As DateTime
        If curDate.Month <= 6 Then
            Return New DateTime(curDate.Year, 1, 1)
        Else
            Return New DateTime(curDate.Year, 7, 1)
        End If
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetSemesterEndDate(curDate As DateTime) As DateTime
        Dim dtmSemesterEndDate As DateTime

        ' Begin plus six months minus one day gives Jun 30 or Dec 31.
        dtmSemesterEndDate = GetSemesterBeginDate(curDate).AddMonths(6)
        Return dtmSemesterEndDate.AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastSemesterBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastSemesterBeginDate As DateTime

        dtmLastSemesterBeginDate = GetLastSemesterEndDate(curDate)
        Return GetSemesterBeginDate(dtmLastSemesterBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastSemesterEndDate(curDate As DateTime) As DateTime
        Return GetSemesterBeginDate(curDate).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextSemesterBeginDate(curDate As DateTime) As DateTime
        Return GetSemesterEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Halbjahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextSemesterEndDate(curDate As DateTime) As DateTime
        Return GetSemesterEndDate(GetNextSemesterBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetYearBeginDate(curDate As DateTime) As DateTime
        Return New DateTime(curDate.Year, 1, 1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetYearEndDate(curDate As DateTime) As DateTime
        Return New DateTime(curDate.Year, 12, 31)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des letzten Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastYearBeginDate(curDate As DateTime) As DateTime
        Dim dtmLastYearBeginDate As DateTime

        dtmLastYearBeginDate = GetLastYearEndDate(curDate)
        Return GetYearBeginDate(dtmLastYearBeginDate)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des letzten Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetLastYearEndDate(curDate As DateTime) As DateTime
        Return GetYearBeginDate(curDate).AddDays(-1)
    End Function

    ''' <summary>
    ''' Ermittelt das Anfangsdatum des nächsten Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextYearBeginDate(curDate As DateTime) As DateTime
        Return GetYearEndDate(curDate).AddDays(1)
    End Function

    ''' <summary>
    ''' Ermittelt das Enddatum des nächsten Jahres.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetNextYearEndDate(curDate As DateTime) As DateTime
        Return GetYearEndDate(GetNextYearBeginDate(curDate))
    End Function

    ''' <summary>
    ''' Prüft zwei Zeitangaben ohne Millisekunden auf Gleichheit.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function EqualsDateWithoutMilisecond(firstDate As DateTime,
                                             secondDate As DateTime) _
                                             As Boolean

        ' DateTime.Equals compares ticks only and ignores Kind, so equal wall-clock values with
        ' different Kind compare equal. Sub-millisecond ticks are also dropped before comparing.
        Return DateTime.Equals(TrimMilliseconds(firstDate),
                               TrimMilliseconds(secondDate))
    End Function

    ''' <summary>
    ''' Entfernt die Millisekunden.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TrimMilliseconds(dt As DateTime) As DateTime
        ' Rebuilding from components drops every tick below one second and keeps Kind. Example:
        ' 12:00:05.999 becomes 12:00:05.
        Return New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour,
             dt.Minute, dt.Second, 0, dt.Kind)
    End Function

    ''' <summary>
    ''' Entfernt die Millisekunden.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TruncateMilliseconds(dt As DateTime) As DateTime
        Dim timeSpan As TimeSpan = TimeSpan.FromTicks(dt.Ticks)
        ' Rounds to the nearest whole second with midpoint to even. Example: 12:00:05.6 becomes
        ' 12:00:06.
        Dim roundedSeconds As TimeSpan =
            TimeSpan.FromSeconds(Math.Round(timeSpan.TotalSeconds))
        ' Adding to New DateTime() yields Kind Unspecified, whatever the input's Kind.
        Return New DateTime() + roundedSeconds
    End Function

    ''' <summary>
    ''' Konvertiert eine Zeitangabe von Sqlite zu MSSql.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function ConvertSqliteToMSSql(dt As DateTime) As DateTime
        Dim timeSpan As TimeSpan = TimeSpan.FromTicks(dt.Ticks)
        Dim roundedSeconds As TimeSpan =
            TimeSpan.FromSeconds(Math.Truncate(timeSpan.TotalSeconds * 1000) /
                                 1000)
        Return New DateTime() + roundedSeconds
    End Function

    ''' <summary>
    ''' Rundet die Millisekunden.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function RoundMiliseconds(ByVal dt As DateTime, digits As Integer) As DateTime
        Dim timeSpan As TimeSpan = TimeSpan.FromTicks(dt.Ticks)
        ' digits counts decimal places of seconds, so 3 means the nearest millisecond. Math.Round
        ' throws ArgumentOutOfRangeException outside 0 to 15, and midpoints round to even.
        Dim roundedSeconds As TimeSpan =
            TimeSpan.FromSeconds(Math.Round(timeSpan.TotalSeconds, digits))
        Return New DateTime() + roundedSeconds
    End Function

    ''' <summary>
    ''' Rundet die Millisekunden.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function RoundMiliseconds(ByVal dt As DateTime, digits As Integer,
                                     mode As MidpointRounding) As DateTime
        Dim timeSpan As TimeSpan = TimeSpan.FromTicks(dt.Ticks)
        ' The same as above, but mode decides how midpoints are rounded.
        Dim roundedSeconds As TimeSpan =
            TimeSpan.FromSeconds(Math.Round(timeSpan.TotalSeconds, digits, mode))
        Return New DateTime() + roundedSeconds
    End Function

End Module

''' <summary>
''' Two-month block n of a year covers months 2n-1 and 2n.
''' </summary>
Public Class HalfTrimesterInfo

    Private _halfTrimester As Integer
    Private _year As Integer
    Private _startDate, _endDate As Date

    Public ReadOnly Property HalfTrimester() As Integer
        Get
            Return _halfTrimester
        End Get
    End Property

    Public ReadOnly Property Year() As Integer
        Get
            Return _year
        End Get
    End Property

    Public ReadOnly Property BeginDate() As Date
        Get
            Return _startDate
        End Get
    End Property

    Public ReadOnly Property EndDate() As Date
        Get
            Return _endDate
        End Get
    End Property

    Public Sub New(trimester As Integer, year As Integer)
        If trimester >= 1 AndAlso trimester <= 6 AndAlso
            year >= 0 AndAlso year <= 9999 Then
            _halfTrimester = trimester
            _year = year
            ' Example: n = 6 gives Nov 1 to Dec 31.
            _startDate = New Date(_year, (_halfTrimester * 2) - 1, 1)
            _endDate = _startDate.AddMonths(2).AddDays(-1)
        Else
            Throw New ArgumentException("Das halbe Trimester muss eine Zahl zwischen 1 und 6 und das Jahr eine Zahl zwischen 0 und 9999 sein")
        End If
    End Sub

End Class

Public Class QuarterInfo

    Private _quarter As Integer
    Private _year As Integer
    Private _startDate, _endDate As Date

    Public ReadOnly Property Quarter() As Integer
        Get
            Return _quarter
        End Get
    End Property

    Public ReadOnly Property Year() As Integer
        Get
            Return _year
        End Get
    End Property

    Public ReadOnly Property BeginDate() As Date
        Get
            Return _startDate
        End Get
    End Property

    Public ReadOnly Property EndDate() As Date
        Get
            Return _endDate
        End Get
    End Property

    Public Sub New(quarter As Integer, year As Integer)
        If quarter >= 1 AndAlso quarter <= 4 AndAlso
            year >= 0 AndAlso year <= 9999 Then
            _quarter = quarter
            _year = year
            ' Example: quarter 4 gives Oct 1 to Dec 31. Adding months and then subtracting a day
            ' handles months of 30 or 31 days.
            _startDate = New Date(_year, (_quarter * 3) - 2, 1)
            _endDate = _startDate.AddMonths(3).AddDays(-1)
        Else
            Throw New ArgumentException("Das Quartal muss eine Zahl zwischen 1 und 4 und das Jahr eine Zahl zwischen 0 und 9999 sein")
        End If
    End Sub

End Class

Public Class TrimesterInfo

    Private _trimester As Integer
    Private _year As Integer
    Private _startDate, _endDate As Date

    Public ReadOnly Property Trimester() As Integer
        Get
            Return _trimester
        End Get
    End Property

    Public ReadOnly Property Year() As Integer
        Get
            Return _year
        End Get
    End Property

    Public ReadOnly Property BeginDate() As Date
        Get
            Return _startDate
        End Get
    End Property

    Public ReadOnly Property EndDate() As Date
        Get
            Return _endDate
        End Get
    End Property

    Public Sub New(trimester As Integer, year As Integer)
        If trimester >= 1 AndAlso trimester <= 3 AndAlso
            year >= 0 AndAlso year <= 9999 Then
            _trimester = trimester
            _year = year
            ' Example: trimester 2 gives May 1 to Aug 31.
            _startDate = New Date(_year, (_trimester * 4) - 3, 1)
            _endDate = _startDate.AddMonths(4).AddDays(-1)
        Else
            Throw New ArgumentException("Das Trimester muss eine Zahl zwischen 1 und 3 und das Jahr eine Zahl zwischen 0 und 9999 sein")
        End If
    End Sub

End Class
