Imports Ixtelix.Core
Imports Xunit

Public Class IxtelixCoreTests

    <Fact>
    Public Sub DateExtensions_GivePeriodDates()
        ' Weeks start on Monday: the Sunday 10 March belongs to the week beginning 4 March.
        Dim d As New Date(2024, 3, 10) ' a Sunday
        Assert.Equal(New Date(2024, 3, 4), d.GetWeekBeginDate())
        ' 2024 is a leap year, so a period ending in February ends on the 29th.
        Assert.Equal(New Date(2024, 2, 29), d.GetLastHalfTrimesterEndDate())
        ' The calendar quarter before the one holding March 2024 begins on 1 October 2023.
        Assert.Equal(New Date(2023, 10, 1), d.GetLastQuarterBeginDate())
        ' The expected dates fit four-month periods: the one holding March ends in April, the next
        ' in August.
        Assert.Equal(New Date(2024, 8, 31), d.GetNextTrimesterEndDate())
        Assert.Equal(New Date(2024, 6, 30), d.GetSemesterEndDate())
        ' March gives 4, so these quarters are not the calendar quarters, where March is in the
        ' first.
        Assert.Equal(4, d.GetFinancialQuarter())
    End Sub

    <Fact>
    Public Sub CmdArgsAnalyzer_SplitsSwitchesValuesAndInvalidArgs()
        Dim analyzer As New CmdArgsAnalyzer("mode", "v")
        analyzer.AnalyzeArgs({"-mode:C:\tmp", "/V", "dump.dbdmp", "-bogus", "second"})
        ' Only the first colon separates name and value, so the drive colon stays in the value.
        Assert.Equal("C:\tmp", analyzer.ArgValues("mode"))
        ' Both - and / start a switch, and the name matches regardless of case; a switch without
        ' value holds True.
        Assert.Equal(True, analyzer.ArgValues("V"))
        ' Arguments without a switch prefix are numbered from 1 after NoArgName, in the order
        ' given.
        Assert.Equal("dump.dbdmp", analyzer.ArgValues(CmdArgsAnalyzer.NoArgName & "1"))
        Assert.Equal("second", analyzer.ArgValues(CmdArgsAnalyzer.NoArgName & "2"))
        Assert.Equal({"bogus"}, analyzer.InvalidArgs)
    End Sub

    ''' <summary>
    ''' A switch given twice keeps the later value, and a second analysis without arguments keeps
    ''' no invalid arguments of the first.
    ''' </summary>
    <Fact>
    Public Sub CmdArgsAnalyzer_TakesARepeatedSwitchAndForgetsTheLastRunsInvalidArgs()
        Dim analyzer As New CmdArgsAnalyzer("mode")
        analyzer.AnalyzeArgs({"-mode:a", "-mode:b", "-bogus"})
        Assert.Equal("b", analyzer.ArgValues("mode"))
        Assert.True(analyzer.HasInvalidArgs)
        analyzer.AnalyzeArgs({})
        Assert.False(analyzer.HasInvalidArgs)
    End Sub

    Private Class Row
        Public Property Name As String
        ''' <summary>
        ''' The indexer takes a parameter, so it cannot be read like a plain property; its values
        ''' would also differ for a and b.
        ''' </summary>
        Default Public ReadOnly Property Cell(index As Integer) As String
            Get
                Return Name & index
            End Get
        End Property
    End Class

    <Fact>
    Public Sub ObjectComparer_ComparesObjectsWithAnIndexer()
        Dim diffs = ObjectComparer.GetDifferences(New Row With {.Name = "a"}, New Row With {.Name = "b"})
        ' Only Name is reported, so the comparer skips the indexer instead of failing on it.
        Assert.Equal("Name", Assert.Single(diffs).PropertyName)
    End Sub

    <Fact>
    Public Sub SRDescription_ReadsTheTextFromTheResourceClassOfTheGivenType()
        ' A designer class (Friend, Shared ResourceManager) as the enum descriptions of 035 use it.
        Dim resourceClass As Type = GetType(Ixtelix.Core.Logging.SimpleLogger).Assembly.GetType("Ixtelix.Core.Logging.LoggerStrings")
        ' An existing key gives the resource text from the given class.
        Assert.Equal("Fehler", New SRDescriptionAttribute(resourceClass, "LogLevelNameError").Description)
        ' A missing key falls back to the key itself as description.
        Assert.Equal("NoSuchKey", New SRDescriptionAttribute(resourceClass, "NoSuchKey").Description)
    End Sub

    Private Class Item
        Inherits EditableObjectExtended
        Public Property Name As String
    End Class

    Private Class Items
        Inherits EditableObjectsExtended(Of Item)
    End Class

    <Fact>
    Public Sub EditableObjectsExtended_TracksSortsAndRejectsChanges()
        Dim first As New Item With {.Name = "B"}, second As New Item With {.Name = "A"}
        Dim list As New Items()
        list.Add(first)
        list.Add(second)
        Assert.True(list.HasChanges)
        list.AcceptChanges()
        Assert.False(list.HasChanges)

        list.Sort = "Name"
        Assert.Same(second, list(0))
        ' Sorting reorders the list but is not a change.
        Assert.False(list.HasChanges)

        list.Remove(second)
        Assert.True(list.HasChanges)
        list.RejectChanges()
        Assert.False(list.HasChanges)
        Assert.Equal(2, list.Count)
        ' RejectChanges brings the removed item back, and the Name sort still puts A first.
        Assert.Same(second, list(0))

        first.SetHasChanges()
        ' An item's own change is seen by the list, and the item's accept clears it again.
        Assert.True(list.HasChanges)
        first.AcceptChanges()
        Assert.False(list.HasChanges)
    End Sub

    <Fact>
    Public Sub EditableObjectsExtended_KeepsAnAddedItemWhenAnItemsOwnChangeIsRejected()
        Dim first As New Item With {.Name = "A"}
        Dim list As New Items()
        list.Add(first)
        list.AcceptChanges()
        list.Add(New Item With {.Name = "B"})
        first.SetHasChanges()
        first.RejectChanges()
        ' The item's own reject undoes only its change; the list still holds the added B.
        Assert.True(list.HasChanges)
        list.RejectChanges()
        ' The list's reject removes B, which was added after the last accept.
        Assert.Same(first, Assert.Single(list))
    End Sub

    ''' <summary>
    ''' An item's own accept reaches the collection's listeners once, after the collection was
    ''' accepted and after it was restored by RejectChanges.
    ''' </summary>
    <Fact>
    Public Sub EditableObjectsExtended_ForwardsAnItemsAcceptOnce()
        Dim first As New Item With {.Name = "A"}
        Dim list As New Items()
        list.Add(first)
        list.AcceptChanges()
        Dim accepts As Integer = 0
        ' Counts each AcceptChangesCommitted the list raises.
        AddHandler list.AcceptChangesCommitted, Sub(sender, e) accepts += 1
        first.SetHasChanges()
        first.AcceptChanges()
        Assert.Equal(1, accepts)

        list.Add(New Item With {.Name = "B"})
        ' Removes B and restores the accepted state, after which the item's accept must still
        ' reach the handler exactly once more.
        list.RejectChanges()
        first.SetHasChanges()
        first.AcceptChanges()
        Assert.Equal(2, accepts)
    End Sub

End Class
