''' <summary>
''' Holds a booking as plain data: a Booking has header fields and a list of BookingLine entries,
''' and each line has accounts, currency, a tax code and an array of Betraege amounts. AutoBalance
''' sums the base-currency amount of every entry on each side. When the two sides still differ after
''' rounding to two decimals, it appends one rounding line. Buchungen must be set and must hold at
''' least two lines before AutoBalance runs.
''' </summary>
Public Class Booking
    Public Property BuchungNr As Int32
    Public Property Kondition As ProffixKondition
    Public Property Verfalldatum As String
    Public Property Adresse As ProffixAddress
    Public Property Buchungsdatum As String
    Public Property Belegdatum As String
    Public Property Belegnummer As Int32
    Public Property EsrKodierzeile As String
    Public Property Herkunft As Int32 = 0
    Public Property Buchungen As List(Of BookingLine)

    ''' <summary>
    ''' The added line sets only one account, so a second call finds a zero difference and adds
    ''' nothing.
    ''' </summary>
    Public Sub AutoBalance(Optional roundingAcc As String = "3995")
        Dim debitTotal As Decimal = 0D
        Dim creditTotal As Decimal = 0D

        ' Index 1 is the second line, and with fewer than two lines the List indexer throws
        ' ArgumentOutOfRangeException.
        Dim taxCodeToUse As Steuercode = Me.Buchungen(1).Steuercode

        For Each line In Me.Buchungen
            For Each betrag In line.Betraege
                ' A line with both accounts counts on both sides; lines with neither are
                ' ignored.
                If line.SollKonto IsNot Nothing Then
                    debitTotal += betrag.BetragSW
                End If
                If line.HabenKonto IsNot Nothing Then
                    creditTotal += betrag.BetragSW
                End If
            Next
        Next

        ' Math.Round uses banker's rounding by default, so a gap below half a cent, such as
        ' 100.004 against 100.00, rounds to zero and no line is added.
        Dim diff As Decimal = Math.Round((debitTotal - creditTotal), 2)

        If Math.Abs(diff) <> 0 Then
            ' The base and foreign amounts are equal because the rate is fixed at 1.
            Dim rndLine As BookingLine = New BookingLine() With {
                .Buchungsart = New Buchungsart() With {.BuchungsartNr = "DRG"},
                .Waehrung = New Waehrung() With {.WaehrungNr = "CHF"},
                .Kurs = 1,
                .Steuercode = taxCodeToUse,
                .SteuerbuchungFW = 0D,
                .SteuerbuchungSW = 0D,
                .Betraege = {
                        New Betraege() With {
                            .BetragSW = Math.Abs(diff),
                            .BetragFW = Math.Abs(diff),
                            .Buchungstext = "Rundungausgleich"
                        }
                    }
            }
            ' For example, debit 150.00 and credit 149.95 give a diff of 0.05, which goes to the
            ' rounding account on the credit side so that both totals reach 150.00; a negative
            ' diff goes to the debit side instead.
            If diff > 0 Then
                rndLine.HabenKonto = New Konto() With {
                   .KontoNr = roundingAcc
                }
            Else
                rndLine.SollKonto = New Konto() With {
                    .KontoNr = roundingAcc
                }
            End If
            Me.Buchungen.Add(rndLine)
        End If
    End Sub

    ''' <summary>
    ''' The document number and date, as the ExistingBookings window lists the booking.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return $"{Belegnummer} ({Belegdatum})"
    End Function

    Class ProffixKondition
        Public Property KonditionNr As Int32
        Public Property Bezeichnung As String
    End Class
End Class

Public Class BookingLine
    Public Property Buchungsart As Buchungsart
    Public Property Waehrung As Waehrung
    Public Property SollKonto As Konto
    Public Property HabenKonto As Konto
    Public Property Kurs As Int32 = 1
    Public Property Steuercode As Steuercode
    Public Property SteuerbuchungFW As Decimal
    Public Property SteuerbuchungSW As Decimal
    ''' <summary>
    ''' Each entry in this array adds to the booking totals separately.
    ''' </summary>
    Public Property Betraege As Betraege()
End Class

Public Class Betraege
    Public Property BetragSW As Decimal
    Public Property BetragFW As Decimal
    Public Property Buchungstext As String
End Class

Public Class Waehrung
    Public Property WaehrungNr As String = "CHF"
End Class

Public Class Konto
    Public Property KontoNr As String
End Class

Public Class Steuercode
    Public Property SteuercodeNr As Int32
End Class

Public Class Buchungsart
    Public Property BuchungsartNr As String
End Class
