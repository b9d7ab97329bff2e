Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports Api.Balance
Imports Api.Balance.Import
Imports Api.TechnicalData
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiBalanceImportTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance per test, so each test has its own Application, temporary
    ''' folder and pair of item keys.
    ''' </summary>
    Private ReadOnly app As New Api.Application()
    ''' <summary>
    ''' Unique per instance. The import files are written here, and parameters 34 and 77 get this
    ''' path as their default; Dispose deletes it with its contents.
    ''' </summary>
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "balimp-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Captured before the constructor changes the culture, so that Dispose can restore it.
    ''' </summary>
    Private ReadOnly oldCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' Keys of the two active object items inserted in the constructor. The assertions on
    ''' ObjectItemKey compare stored rows with them.
    ''' </summary>
    Private ReadOnly g1 As Guid = Guid.NewGuid()
    Private ReadOnly p1 As Guid = Guid.NewGuid()

    Public Sub New()
        ' Unlike the other test classes, this one runs CreateTables in every constructor, not once
        ' per process.
        TestDb.CreateTables("tblWasteData", "tblWasteType", "tblObjectItems", "tblSystemModules", "tblSystemParameters",
                            "tblSystemParameterData", "tblProtocols", "tblProtocolTypes", "tblProtocolDetails", "tblObjectTypes", "tblAddresses", "tblContacts")
        Directory.CreateDirectory(dir)
        ' The scales write Swiss dates and numbers; the program reads them in its users' culture.
        CultureInfo.DefaultThreadCurrentCulture = New CultureInfo("de-CH")
        ' Sets both the default for new threads and the current thread, so continuations that
        ' resume on pool threads after an await also use de-CH.
        Thread.CurrentThread.CurrentCulture = CultureInfo.DefaultThreadCurrentCulture
        TestDb.Execute("INSERT INTO [tblSystemModules] ([Key], [ModuleNbr], [ModulName]) VALUES ('" & Guid.NewGuid().ToString() & "', 1, 'Ladevorgänge')")
        ' Each entry is code, value type and default separated by bars; "30|6|" gives an empty
        ' default. Parameters 34 and 77 get the folder as default and PathDialog 1; all others get
        ' 0.
        For Each p In {"21|5|False", "24|1|5", "25|5|False", "28|1|1000", "30|6|", "34|6|" & dir, "76|5|False", "77|6|" & dir, "158|5|False"}
            Dim f = p.Split("|"c)
            TestDb.Execute(String.Format("INSERT INTO [tblSystemParameters] ([Key], [ModuleNbr], [SortNbr], [DisplayText], [CompNbr], [BusinessYearNbr], [ValueType], [DefaultValue], [GroupingNbr], [InternalCode], [IsPassword], [PathDialog]) " &
                                         "VALUES ('{0}', 1, {1}, 'P{1}', 1, 1, {2}, '{3}', 0, {1}, 0, {4})", Guid.NewGuid(), f(0), f(1), f(2), If(f(0) = "34" OrElse f(0) = "77", 1, 0)))
        Next
        ' Two active items, g1 and p1. The file keys ending in the same digits as their WigaNbr
        ' are assigned to them, as the assertions on ObjectItemKey show.
        TestDb.Execute($"INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [WigaNbr], [IsActiv]) VALUES ('{g1}', 'G1200345', '000000001234', 1), ('{p1}', 'P1300777', '000000005678', 1)")
        ' Connects only after the parameters and items are seeded.
        Assert.True(app.SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' DBLogger publishes each protocol's key as a report variable (report server tables).
        RepSrvTestDb.NewManager()
        ' DBLogger.Log is shared by every test and is set here before any import uses it.
        DBLogger.Log.StoreLogFile = False
    End Sub

    ''' <summary>
    ''' Resets the culture for new threads and for the current thread, then deletes the folder
    ''' recursively.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        CultureInfo.DefaultThreadCurrentCulture = Nothing
        Thread.CurrentThread.CurrentCulture = oldCulture
        Directory.Delete(dir, True)
    End Sub

    ''' <summary>As the import window runs it (ImportViewModel.StartProcess); the records of the file come back.</summary>
    Private Async Function Import(fileName As String, lines As String(), checkOnly As Boolean) As Task(Of List(Of ImpTempFileRecord))
        ' Written with code page 1252, so characters such as ä take one byte each.
        Dim file As String = Path.Combine(dir, fileName)
        IO.File.WriteAllLines(file, lines, Encoding.GetEncoding(1252))
        Using imp As New ImportData(app.BalanceManager, Nothing, DBLogger.Log, CancellationToken.None)
            ' Stops the test at once if the parameters seeded in the constructor cannot be read.
            Assert.True(imp.CheckSysParams())
            Assert.True(Await imp.StartImportAsync(file, checkOnly))
            ' Saves the temporary data only on a real run with at least one insertable record. A
            ' check-only run leaves the table empty, as the first test asserts.
            If Not checkOnly AndAlso imp.TempFile.GetRecCountOfCanInsert > 0 Then Assert.True(Await imp.StartSaveTempDataInDB())
            ' The protocol is saved in both modes.
            Await imp.SaveProtocol()
            ' The records are taken before the Using block disposes imp with its temporary file.
            Return imp.TempFile.Records.ToList()
        End Using
    End Function

    Private Function Rows() As List(Of WasteData)
        ' A new BalanceManager on each call, ordered by Time, so the rows reflect the database
        ' after the import.
        Return New BalanceManager(app).WasteDatas.OrderBy(Function(wd) wd.Time).ToList()
    End Function

    <Fact>
    Public Async Function WagonList_ChecksThenImportsOnce_MergingDoubleWeighings() As Task
        Dim head = "nocustomer;customername;type;startdate;starttime;end;kmstart;kmend;quittance;net;tareoubrute;keys;x;north;east;long;lat;date_gps;a;b;c"
        Dim lines = {head,
                     "1;Muster;L;06.05.2024;09:30:00;10:00:00;1000;1010;;250.5;20;0100000000001234;;;;8.5;47.3;06.05.2024 10:00:00;;;",
                     "1;Muster;L;06.05.2024;09:30:00;10:03:00;1010;1011;;100;20;0100000000001234;;;;8.5;47.3;06.05.2024 10:03:00;;;",
                     "2;Beispiel;L;06.05.2024;10:30:00;11:00:00;1011;1020;;1200;30;0100000000005678;;;;8.6;47.4;06.05.2024 11:00:00;;;",
                     "3;Fremd;L;06.05.2024;11:30:00;12:00:00;1020;1030;;80;10;0100000000009999;;;;8.7;47.5;06.05.2024 12:00:00;;;"}

        ' The two lines with the same key and start time count as one record, so four data lines
        ' give three records. A check-only run stores nothing.
        Dim checkedRecs = Await Import("Wagenliste.txt", lines, True)
        Assert.Equal(3, checkedRecs.Count)
        Assert.Empty(Rows())

        Dim recs = Await Import("Wagenliste.txt", lines, False)
        ' The third record's key matches no item, so it gets ContNotFound together with Error. The
        ' second record's WeightExceeded does not stop it from being stored.
        Assert.Equal(ImpErrorCodes.ContNotFound Or ImpErrorCodes.Error, recs(2).ErrorCode)
        Assert.Equal(ImpErrorCodes.WeightExceeded, recs(1).ErrorCode)
        Dim rowsAfter = Rows()
        ' Two rows are stored: the merged weighing and the WeightExceeded one. Its code is stored
        ' as the numeric text of the flag.
        Assert.Equal(2, rowsAfter.Count)
        Dim merged = rowsAfter(0)
        ' G1200345 is split into type G, area 12 and number 00345.
        Assert.Equal({"G", "12", "00345", "G1200345"}, {merged.WasteTypeKey, merged.AreaCode, merged.ObjectNbr, merged.ObjectNbrFull})
        Assert.Equal(g1, merged.ObjectItemKey)
        ' The net values 250.5 and 100 are summed to 350.5. CalcStatus records that two weighings
        ' were added.
        Assert.Equal(350.5F, merged.NetWheightRnd)
        Assert.Equal("Summe aus 2 Wägungen", merged.CalcStatus)
        Assert.Equal(New Date(2024, 5, 6), merged.Date)
        ' Time is kept on the OLE base date and takes the first line's end time, 10:00, not the
        ' 10:03 of the second line.
        Assert.Equal(New Date(1899, 12, 30, 10, 0, 0), merged.Time)
        ' Latitude and longitude of the first line, joined with a comma and keeping the dot as
        ' decimal separator under de-CH.
        Assert.Equal("47.3,8.5", merged.GeoPos)
        ' The kilometres also come from the first line only, 1000 to 1010; the second line's 1010
        ' to 1011 is not added.
        Assert.Equal({1000.0, 1010.0}, {merged.KmStart, merged.KmEnd})
        Assert.Equal(CStr(CInt(ImpErrorCodes.WeightExceeded)), rowsAfter(1).ErrorCode)
        Assert.NotEqual("0", CStr(Gallanix.Dal.GallanixDataSet.GetInstance.ExecuteScalar("SELECT COUNT(*) FROM [tblProtocols]")))

        ' Importing the same file again flags the two stored records AlreadyImported and adds no
        ' rows.
        Dim again = Await Import("Wagenliste.txt", lines, False)
        Assert.All(again.Take(2), Sub(r) Assert.True(r.ErrorCode.HasFlag(ImpErrorCodes.AlreadyImported)))
        Assert.Equal(2, Rows().Count)
    End Function

    <Fact>
    Public Async Function TargoExportAndLogFile_AreRecognised_AnErrWeighingGetsTheContainersAverage() As Task
        ' The sep= line and the header make this a tab-separated export. Per the assertions below,
        ' its fields 3 to 6 become gross 1500, net 300, tare 1200 and rounded net 300.
        Await Import("Export.txt", {"sep=", ";Export von Waagendaten [2024-05-06]",
                                    String.Join(vbTab, {"0100000000005678", "C", "1500", "300", "1200", "300", "", "06.05.2024", "14:27:47", "", "GA+GU 345"})}, False)
        ' A log line with weight zero and status Err gets CalcAverageWeight. Its rounded net is
        ' the container's average, here 300 from the single earlier weighing of p1.
        Dim recs = Await Import("logDateien1.im", {"07.05.24,08:15:00,0100000000005678,00000.000,Err,7.7,00777,1"}, False)

        Assert.Equal(ImpErrorCodes.CalcAverageWeight, recs.Single().ErrorCode)
        Dim rowsAfter = Rows().OrderBy(Function(wd) wd.Date).ToList()
        Assert.Equal(2, rowsAfter.Count)
        Assert.Equal({1500.0F, 300.0F, 1200.0F, 300.0F}, {rowsAfter(0).GrossWheight, rowsAfter(0).NetWheight, rowsAfter(0).TareWheight, rowsAfter(0).NetWheightRnd})
        Assert.Equal(New Date(2024, 5, 7), rowsAfter(1).Date)
        ' Time is kept on the OLE base date, as in the wagon list.
        Assert.Equal(New Date(1899, 12, 30, 8, 15, 0), rowsAfter(1).Time)
        Assert.Equal(300.0F, rowsAfter(1).NetWheightRnd)
        Assert.Equal(p1, rowsAfter(1).ObjectItemKey)
    End Function

    <Fact>
    Public Async Function WeighingOfAnInactiveContainer_IsNotStored() As Task
        ' An item with IsActiv 0; its weighing must not produce a row.
        TestDb.Execute($"INSERT INTO [tblObjectItems] ([Key], [ObjectIDMan], [WigaNbr], [IsActiv]) VALUES ('{Guid.NewGuid()}', 'G1200999', '000000004321', 0)")
        Await Import("Export.txt", {"sep=", ";Export von Waagendaten [2024-05-06]",
                                    String.Join(vbTab, {"0100000000004321", "C", "1500", "300", "1200", "300", "", "06.05.2024", "14:27:47", "", "GA+GU 999"})}, False)
        Assert.Empty(Rows())
    End Function

    <Fact>
    Public Sub TempFile_ReadsAnyHeaderAfterANarrowerOne_AndAFileItCannotReadStaysFree()
        Dim narrow = Path.Combine(dir, "narrow.txt"), wide = Path.Combine(dir, "wide.txt"), bad = Path.Combine(dir, "bad.txt")
        ' narrow has one column and wide has two. bad names a column that ImpTempFileRecord does
        ' not have.
        File.WriteAllLines(narrow, {"ObjectNbrFull" & vbTab, "G1200345" & vbTab})
        File.WriteAllLines(wide, {"ObjectNbrFull" & vbTab & "AreaCode" & vbTab, "P1300777" & vbTab & "13" & vbTab})
        File.WriteAllLines(bad, {"ObjectNbrFull" & vbTab & "NoSuchColumn" & vbTab, "G1200345" & vbTab & "x" & vbTab})
        Try
            Using f As New ImpTempFile(TempFileMode.Read, narrow)
                Assert.Equal("G1200345", f.Records.Single().ObjectNbrFull)
            End Using
            ' Reading the wide file after the narrow one shows that the columns are not fixed by
            ' the first header read.
            Using f As New ImpTempFile(TempFileMode.Read, wide)
                Assert.Equal({"P1300777", "13"}, {f.Records.Single().ObjectNbrFull, f.Records.Single().AreaCode})
            End Using
            ' In either mode an unknown column throws InvalidOperationException. Opening the file
            ' exclusively afterwards shows that the failed constructor did not leave it open.
            For Each mode In {TempFileMode.Write, TempFileMode.Read}
                Assert.Throws(Of InvalidOperationException)(Function() New ImpTempFile(mode, bad))
                File.Open(bad, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
            Next
        Finally
            ' The columns are shared by every temp file: a header of all of them gives them back.
            File.WriteAllLines(narrow, {String.Join(vbTab, TypeDescriptor.GetProperties(GetType(ImpTempFileRecord)).Cast(Of PropertyDescriptor)().Select(Function(p) p.Name))})
            Using New ImpTempFile(TempFileMode.Read, narrow)
            End Using
        End Try
    End Sub

End Class
