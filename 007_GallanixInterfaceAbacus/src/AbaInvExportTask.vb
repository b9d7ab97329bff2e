Imports System.IO
Imports System.Threading
Imports Api.Address
Imports Api.Invoice
Imports Gallanix.Interface.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Tasks

''' <summary>
''' Writes each selected invoice as an Abacus XML file (customer and document) into DirPath and
''' marks it as delivered to accounting.
''' </summary>
Public Class AbaInvExportTask
    Inherits BaseInvExportTask

    Public Sub New(app As Api.Application, progress As IProgress(Of ProgressInfo), log As SimpleLogger, Optional ct As CancellationToken = Nothing)
        MyBase.New(app, progress, log, ct)
    End Sub

    ''' <summary>
    ''' Must name an existing folder, or RunFileExport logs an error and returns 0 before loading
    ''' any invoice.
    ''' </summary>
    Public Property DirPath As String

    ''' <summary>
    ''' Returns the number of invoices written.
    ''' </summary>
    Public Function Start() As Integer
        ' RunFileExport loads the filtered invoices, sets the progress maximum to their count and
        ' then calls WriteFiles.
        Return RunFileExport("Abacus", Me.DirPath, AddressOf WriteFiles)
    End Function

    Private Function WriteFiles(invList As DocHdrs) As Integer
        Dim count As Integer
        For Each inv In invList
            ' Cancelling stops before the next invoice, and the count of files already written is
            ' returned.
            If Ct.IsCancellationRequested Then Exit For
            SetNextProgress(inv.InvNbr)

            If Not CanExport(inv, AddressOf HasNoDetails, AddressOf HasMissingAccountNumber, AddressOf GetDeductionAddCreditAcc) Then Continue For

            Dim dokTypeTxt As String = GetDocTypeText(inv)
            ' CanExport has already confirmed that the invoice address is an Address, so this cast
            ' succeeds.
            Dim adr As Address = CType(inv.InvAddress, Address)
            Dim xml As New XElement("AbaConnectContainer",
                                    New XElement("TaskCount", 1),
                                    New XElement("Task",
                                                 New XElement("Transaction", ToXElement(adr, inv.InvDate.GetValueOrDefault), ToXElement(inv))))
            ' For example, a credit note numbered 1234 becomes Gutschrift_1234.xml, replacing any
            ' file of that name.
            xml.Save(Path.Combine(Me.DirPath, $"{dokTypeTxt}_{inv.InvNbr}.xml"))

            ' This runs only after the file is saved, so an invoice whose save throws stays
            ' unmarked.
            SetDelivered(inv)
            count += 1
            Log.InfoFormat("{0} ""{1}"" erfolgreich zu Abacus exportiert.", dokTypeTxt, inv.InvNbr)
        Next
        Return count
    End Function

End Class
