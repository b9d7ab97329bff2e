Imports System.ComponentModel
Imports Api.CashDesk
Imports Gallanix.Dal
Imports Ixtelix.Data.Core
Imports Xunit

Public Class ApiCashDeskTests

    ''' <summary>
    ''' This is shared, so the tables are created once for this class and rows from earlier tests
    ''' remain.
    ''' </summary>
    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblCashDevice", "tblCashJournal", "tblJournalized")
            tablesCreated = True
        End If
        Dim ds = GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New CashDeskManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
        ' The data set is shared across test classes, so the company number is set back to 0
        ' before every test.
        ds.CompanyNr = 0
    End Sub

    ''' <summary>
    ''' Returns the device unsaved, so the caller saves it either alone or together with journals
    ''' added by AddJournal.
    ''' </summary>
    Private Shared Function NewDevice(cm As CashDeskManager, name As String, pc As String) As CashDevice
        Dim device As CashDevice = cm.CashDevices.AddNew()
        device.DeviceName = name
        device.UsedOnDevice = pc
        Return device
    End Function

    ''' <summary>
    ''' Adds the receipt to the device's journal list without saving; saving the device stores it.
    ''' </summary>
    Private Shared Sub AddJournal(device As CashDevice, receiptNbr As Integer, amount As Single)
        Dim journal As CashJournal = device.CashJournals.AddNew()
        journal.ReceiptNbr = receiptNbr
        journal.TotAmountIncl = amount
    End Sub

    <Fact>
    Public Sub FindOnCurrentPC_FindsThisMachinesDevice_ASecondDeviceOnThisPcIsRefused()
        Dim cm As New CashDeskManager(Nothing)
        Assert.True(NewDevice(cm, "Kasse 2", "PC-ANDERS").Save(False))
        Dim mine = NewDevice(cm, "Kasse 1", Environment.MachineName)
        Assert.True(mine.Save(False))

        ' Another device stands on "PC-ANDERS", so FindOnCurrentPC must pick the one whose
        ' UsedOnDevice equals Environment.MachineName.
        Assert.Equal(mine.Key, New CashDeskManager(Nothing).CashDevices.FindOnCurrentPC().Key)
        Dim second = NewDevice(cm, "Kasse 3", Environment.MachineName.ToLowerInvariant())
        ' The lower-case machine name is still refused, so the check for a second device on one PC
        ' ignores case; the error sits on the UsedOnDevice column.
        Assert.False(second.Save(False))
        Assert.NotNull(CType(second, IDataErrorInfo)("UsedOnDevice"))
        ' An empty UsedOnDevice does not count as the same PC, so the device saves.
        second.UsedOnDevice = ""
        Assert.True(second.Save(False))
    End Sub

    ''' <summary>
    ''' The next receipt number starts at the device's start number and passes over numbers
    ''' already stored in the journal.
    ''' </summary>
    <Fact>
    Public Sub GetNextReceiptNumber_PassesOverStoredReceiptNumbers()
        Dim cm As New CashDeskManager(Nothing)
        Dim device = NewDevice(cm, "Kasse R", "PC-R")
        device.ReceiptNbrStart = 5041
        Assert.True(device.Save(False))
        ' With no journal rows, the next number is the start number, 5041.
        Assert.Equal(5041, device.GetNextReceiptNumber())

        AddJournal(device, 5041, 10)
        AddJournal(device, 5042, 20)
        Assert.True(device.Save(False))
        ' Once 5041 and 5042 are stored, the next free number is 5043.
        Assert.Equal(5043, device.GetNextReceiptNumber())
        device.ReceiptNbrActual = 5042
        ' Setting ReceiptNbrActual to 5042 leaves the result at 5043.
        Assert.Equal(5043, device.GetNextReceiptNumber())
    End Sub

    ''' <summary>
    ''' The cash drop as CashDropViewModel.Finished does it: a numbered closing of the device and
    ''' its open receipts tagged with that number, stored by saving the device.
    ''' </summary>
    <Fact>
    Public Sub CashDrop_ClosesTheOpenReceiptsUnderTheNewBatchNumber()
        Dim cm As New CashDeskManager(Nothing)
        Dim device = NewDevice(cm, "Kasse D", "PC-D")
        AddJournal(device, 7001, 12.5F)
        AddJournal(device, 7002, 7.45F)
        Assert.True(device.Save(False))

        Dim batch As Journalized = device.Journalizeds.AddNew()
        ' The batch number is taken before any receipt is tagged and is then used both for the
        ' batch and for each receipt.
        Dim nbr As Integer = batch.GetNextJournalizedNbr()
        batch.JournalNumber = nbr
        batch.JournalizeDate = Now
        For Each jrnl As CashJournal In device.CashJournals
            ' Only receipts not yet journalized are tagged, so receipts closed by an earlier batch
            ' keep their number.
            If Not jrnl.Journalized Then
                jrnl.Journalized = True
                jrnl.JournalizedNumber = nbr
            End If
        Next
        ' One save of the device stores the batch and the tagged receipts together.
        Assert.True(device.Save(False))

        Dim fresh As New CashDeskManager(Nothing)
        Dim readDevice As CashDevice = fresh.CashDevices.Find(device.Key)
        Dim readBatch As Journalized = Assert.Single(readDevice.Journalizeds)
        Assert.Equal(nbr, readBatch.JournalNumber)
        ' The batch reads back both receipts: 12.5 + 7.45 = 19.95.
        Assert.Equal(19.95F, readBatch.CashJournals.Sum(Function(j) j.TotAmountIncl))
        Assert.DoesNotContain(readDevice.CashJournals, Function(j) Not j.Journalized)
        ' A new batch in a fresh manager gets the number after the stored one.
        Assert.Equal(nbr + 1, fresh.Journalizeds.AddNew().GetNextJournalizedNbr())
    End Sub

End Class
