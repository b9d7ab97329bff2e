' Wraps one invoice run and, on construction, loads the run's document headers and computes its
' summary: invoice count, net, VAT and gross totals, and the first-to-last invoice number range.
' The constructor rejects a null run, then calls GetSummary. GetSummary selects the headers
' through the filter from GetFilter, ordered by run, invoice and document number. ToString gives a
' short German label of run number, start date and user.
Imports Api.Invoice
Imports Ixtelix.Data

Public Class InvoiceRunInfo

    Private ReadOnly _InvRun As InvoiceRun
    Private _docHdrsList As DocHdrs
    Private _InvoiceCount As Int32
    Private _TotNetAmount As Decimal
    Private _TotAmountVat As Decimal
    Private _TotalAmount As Decimal
    Private _InvNumberRange As String

    Public Sub New(invRun As InvoiceRun)
        If invRun Is Nothing Then
            Throw New ArgumentNullException(NameOf(invRun))
        End If

        _InvRun = invRun

        ' GetSummary reads InvRun, so it must run after _InvRun is assigned. The figures are
        ' computed once here and change later only through the public setters.
        GetSummary()
    End Sub

    Public ReadOnly Property InvRun As InvoiceRun
        Get
            Return _InvRun
        End Get
    End Property

    Public ReadOnly Property DocHdrsList As DocHdrs
        Get
            Return _docHdrsList
        End Get
    End Property

    Public Property InvoiceCount As Int32
        Get
            Return _InvoiceCount
        End Get
        Set(value As Int32)
            _InvoiceCount = value
        End Set
    End Property

    Public Property TotNetAmount As Decimal
        Get
            Return _TotNetAmount
        End Get
        Set(value As Decimal)
            _TotNetAmount = value
        End Set
    End Property

    Public Property TotAmountVat As Decimal
        Get
            Return _TotAmountVat
        End Get
        Set(value As Decimal)
            _TotAmountVat = value
        End Set
    End Property

    Public Property TotalAmount As Decimal
        Get
            Return _TotalAmount
        End Get
        Set(value As Decimal)
            _TotalAmount = value
        End Set
    End Property

    Public Property InvNumberRange As String
        Get
            Return _InvNumberRange
        End Get
        Set(value As String)
            _InvNumberRange = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New System.Text.StringBuilder()
        sb.Append("Nr.: ")
        sb.Append(InvRun.RunNr)
        sb.Append(" Erstellt am ")
        ' A run without a start time prints the default DateTime in short date format instead of
        ' failing.
        sb.Append(InvRun.RunStartTime.GetValueOrDefault().ToString("d"))
        sb.Append(" von ")
        sb.Append(InvRun.RunUser)

        Return sb.ToString()
    End Function

    Friend Function GetFilter() As String
        ' The run number is appended unquoted, so for run 42 the filter is [InvoiceRunNbr] = 42.
        Return "[InvoiceRunNbr] = " + InvRun.RunNr.ToString()
    End Function

    Private Sub GetSummary()
        If (InvRun Is Nothing = False) Then
            _docHdrsList = New DocHdrs(InvRun.Manager, True)
            _docHdrsList.Select(GetFilter(), "InvoiceRunNbr, InvNbr, DocNr")

            ' With no matching headers, DocHdrsList is still set, the totals keep their zero
            ' defaults and InvNumberRange stays Nothing.
            If (_docHdrsList.Count = 0) = False Then
                InvoiceCount = _docHdrsList.Count
                TotNetAmount = _docHdrsList.Sum(Function(itm) (itm.AmountExcl))
                TotAmountVat = _docHdrsList.Sum(Function(itm) (itm.VatTotal))
                TotalAmount = _docHdrsList.Sum(Function(itm) (itm.AmountIncl))

                ' Numbers are ordered by length first and then as strings, so "99" comes before "100".
                Dim byNumber = _docHdrsList.Where(Function(itm) itm.GetNumber() IsNot Nothing).OrderBy(Function(itm) itm.GetNumber().Length).ThenBy(Function(itm) itm.GetNumber()).ToList()
                ' Headers whose GetNumber returns Nothing are left out, so first and last come
                ' only from numbered headers. If none are numbered, both stay Nothing and the
                ' range is empty.
                Dim first As String = If(byNumber.Count > 0, byNumber(0).GetNumber(), Nothing)
                Dim last As String = If(byNumber.Count > 0, byNumber(byNumber.Count - 1).GetNumber(), Nothing)

                Dim invNbrRange As New System.Text.StringBuilder()

                ' Blank numbers are skipped. If first and last are equal, as with a single invoice
                ' "1001", the range still reads "1001 - 1001".
                If (String.IsNullOrWhiteSpace(first) = False) Then
                    invNbrRange.Append(first)
                End If
                If (String.IsNullOrWhiteSpace(last) = False) Then
                    If (invNbrRange.Length > 0) Then invNbrRange.Append(" - ")
                    invNbrRange.Append(last)
                End If
                InvNumberRange = invNbrRange.ToString()
            End If
        End If
    End Sub

End Class
