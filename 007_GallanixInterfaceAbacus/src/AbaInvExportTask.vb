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

    Public Property DirPath As String

    ''' <summary>
    ''' Returns the number of invoices written.
    ''' </summary>
    Public Function Start() As Integer
        Dim count As Integer
        Try
            Log.InfoFormat("Abacus Export gestartet am: {0}", Date.Now.ToString("G"))

            If String.IsNullOrWhiteSpace(Me.DirPath) OrElse Not Directory.Exists(Me.DirPath) Then
                Log.ErrorFormat("Der Ausgabeordner ""{0}"" existiert nicht.", Me.DirPath)
                Return 0
            End If

            Me.IsIndeterminate = True
            Report("Daten für export werden geladen...")
            Dim invList As DocHdrs = GetInvoices()
            If invList.Count = 0 Then
                Log.Warning("Keine Daten zum exportieren gefunden.")
                Return 0
            End If
            Log.InfoFormat("Es wurden {0} Buchungen für den export gefunden.", invList.Count)

            Me.IsIndeterminate = False
            Me.CurrentCount = 0
            Me.MaxCount = invList.Count

            For Each inv In invList
                If Ct.IsCancellationRequested Then Exit For
                SetNextProgress(inv.InvNbr)

                If Not CanExport(inv, AddressOf HasNoDetails, AddressOf HasMissingAccountNumber, AddressOf GetDeductionAddCreditAcc) Then Continue For

                Dim dokTypeTxt As String = GetDocTypeText(inv)
                Dim adr As Address = CType(inv.InvAddress, Address)
                Dim xml As New XElement("AbaConnectContainer",
                                        New XElement("TaskCount", 1),
                                        New XElement("Task",
                                                     New XElement("Transaction", ToXElement(adr, inv.InvDate.GetValueOrDefault), ToXElement(inv))))
                xml.Save(Path.Combine(Me.DirPath, $"{dokTypeTxt}_{inv.InvNbr}.xml"))

                SetDelivered(inv)
                count += 1
                Log.InfoFormat("{0} ""{1}"" erfolgreich zu Abacus exportiert.", dokTypeTxt, inv.InvNbr)
            Next

            Log.InfoFormat("Es wurden {0} Buchungen erfolgreich zu Abacus exportiert.", count)
            Return count
        Catch ex As Exception
            Log.ErrorFormat("Fehler beim Abacus Export:  {0}", ex.Message)
            Throw New InvalidOperationException("Fehler beim Abacus Export.", ex)
        Finally
            Log.InfoFormat("Abacus Export beendet am: {0}", Date.Now.ToString("G"))
        End Try
    End Function

End Class
