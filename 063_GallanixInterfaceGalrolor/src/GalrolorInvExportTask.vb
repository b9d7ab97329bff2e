Imports System.IO
Imports System.Threading
Imports Api.Address
Imports Api.Invoice
Imports Gallanix.Interface.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks

''' <summary>
''' Writes the selected invoices as one NSP posting file (header, addresses, a debit and its
''' credit postings per invoice, footer) in the chosen code page into DirPath and marks them as
''' delivered to accounting.
''' </summary>
Public Class GalrolorInvExportTask
    Inherits BaseInvExportTask

    Public Sub New(app As Api.Application, progress As IProgress(Of ProgressInfo), log As SimpleLogger, Optional ct As CancellationToken = Nothing)
        MyBase.New(app, progress, log, ct)
    End Sub

    Public Property DirPath As String
    Public Property DebtorAccount As String
    Public Property CostCenter As String
    ''' <summary>Code page of the file; 0 = the system's default.</summary>
    Public Property ExportCodePage As Integer

    ''' <summary>
    ''' Returns the number of invoices written.
    ''' </summary>
    Public Function Start() As Integer
        Return RunFileExport("Galrolor", Me.DirPath, AddressOf WriteFile)
    End Function

    Private Function WriteFile(invList As DocHdrs) As Integer
        Dim exported As New List(Of DocHdr)
        Dim addressLines As New List(Of String)
        Dim postingLines As New List(Of String)
        Dim totalDebitAmount As Decimal

        For Each inv In invList
            If Ct.IsCancellationRequested Then Exit For
            SetNextProgress(inv.InvNbr)

            If Not CanExport(inv, AddressOf HasNoDetails, AddressOf HasMissingAccountNumber, AddressOf GetDeductionAddCreditAcc) Then Continue For

            ' Each address once; the street where it has no post-office box.
            Dim adr As Address = CType(inv.InvAddress, Address)
            Dim adrLine As String = ToNspAddressLine(adr, String.IsNullOrWhiteSpace(adr.POBox))
            If Not addressLines.Contains(adrLine) Then addressLines.Add(adrLine)

            postingLines.Add(ToNspDebitPostingLine(inv, Me.DebtorAccount, Me.CostCenter))
            For Each invDet In GetInvDetails(inv)
                postingLines.Add(ToNspCreditPostingLine(invDet, inv, Me.CostCenter))
            Next
            totalDebitAmount += inv.AmountIncl
            exported.Add(inv)
        Next
        If exported.Count = 0 Then Return 0

        Dim fileName As String = Path.Combine(Me.DirPath, $"NSP_{Date.Now:yyyyMMdd_HHmmss}.txt")
        Dim lines As New List(Of String) From {CreateHeaderLine()}
        lines.AddRange(addressLines)
        lines.AddRange(postingLines)
        lines.Add(CreateFooterLine(postingLines.Count, totalDebitAmount))
        File.WriteAllLines(fileName, lines, Text.Encoding.GetEncoding(Me.ExportCodePage))
        Log.InfoFormat("Datei ""{0}"" geschrieben.", fileName)

        For Each inv In exported
            SetDelivered(inv)
            Log.InfoFormat("{0} ""{1}"" erfolgreich zu Galrolor exportiert.", GetDocTypeText(inv), inv.InvNbr)
        Next
        Return exported.Count
    End Function

End Class
