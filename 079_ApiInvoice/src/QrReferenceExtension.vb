Imports System.Text

Module QrReferenceExtension

    ''' <summary>
    ''' Aktualisiert die Qrreferenz des Dokumentes und speichert das Dokument in der Db.
    ''' </summary>
    ''' <param name="docHdr">Die Dokumentenklasse deren Qr-Referenznummer aktualisiert werden soll.</param>
    ''' <returns>Das Ergebnis des Speicherns.</returns>
    Friend Function UpdateQrReference(ByVal docHdr As Api.Invoice.DocHdr) As Boolean

        If docHdr Is Nothing _
            Then Throw New ArgumentNullException(NameOf(docHdr))

        docHdr.VESRCode = CreateQrReference(docHdr)

        ' Aufhebung der Validierung
        docHdr.DoNotValidateNumbers = True
        Try
            UpdateQrReference = docHdr.Save(False)
        Finally
            ' Reaktivieren der Validierung
            docHdr.DoNotValidateNumbers = False
        End Try

    End Function

    ''' <summary>
    ''' Bildet die Qr Referenznummer anhand der Daten im Dokument.
    ''' </summary>
    ''' <param name="docHdr">Das Dokument nach dessen Daten die Qrreferenz aufgebaut werden soll.</param>
    ''' <returns>Die neu ermittelte Qr-Referenz</returns>
    Friend Function CreateQrReference(ByVal docHdr As Api.Invoice.DocHdr) As String

        If docHdr Is Nothing _
            Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim fullNumber As String
        Dim checkDigit As Integer

        ' Missing parameters or zero lengths return Nothing, while a missing invoice address
        ' returns String.Empty. Either value is written to VESRCode and saved by
        ' UpdateQrReference.
        If (docHdr.DocParam Is Nothing) _
            Then Return Nothing

        ' These fields are copied before the length checks, so they are set on docHdr even when
        ' the function then returns Nothing.
        docHdr.BillerAddressKey = docHdr.DocParam.BillerAddressKey
        docHdr.IBANNumber = docHdr.DocParam.IBANNumber

        If (docHdr.DocParam.InvLength = 0) _
            Then Return Nothing

        If (docHdr.DocParam.AdrLength = 0) _
            Then Return Nothing

        If (docHdr.InvAddress Is Nothing) _
            Then Return String.Empty

        ' TryCast yields Nothing if InvAddress is not an Api.Address.Address, and GetFulllNbr then
        ' throws ArgumentNullException.
        fullNumber = GetFulllNbr(docHdr, TryCast(docHdr.InvAddress, Api.Address.Address))
        checkDigit = CalculateCheckDigit(fullNumber)

        ' With a padded 26-digit number the result has 27 characters.
        Return fullNumber & checkDigit.ToString

    End Function

    ''' <summary>
    ''' Formatiert die Rechnungsnummer anhand der Parameter.
    ''' </summary>
    ''' <param name="docHdr">Das Dokument nach deren Daten das Format aufgebaut werden soll.</param>
    ''' <returns>Die formatierte Rechnungsnummer.</returns>
    Private Function GetIvnNbr(ByVal docHdr As Api.Invoice.DocHdr) As String

        If docHdr Is Nothing _
            Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim invNumber As New StringBuilder

        ' For example, with InvLength 6, invoice number "123" becomes "000123". An equal length is
        ' returned as is and a longer one throws.
        If (docHdr.InvNbr.Length < docHdr.DocParam.InvLength) Then
            invNumber.Insert(0, "0", docHdr.DocParam.InvLength - docHdr.InvNbr.Length)
            invNumber.Append(docHdr.InvNbr)
            Return invNumber.ToString
        ElseIf (docHdr.InvNbr.Length > docHdr.DocParam.InvLength) Then
            ' {0} receives the actual length and {1} the configured maximum.
            Throw New InvalidOperationException(String.Format(InvoiceStrings.ExceptionTextInvNbrLengthOverTheLimit, docHdr.InvNbr.Length, docHdr.DocParam.InvLength))
        Else
            Return docHdr.InvNbr.ToString
        End If

    End Function

    ''' <summary>
    ''' Formatiert die Addressnummer anhand der Parameter.
    ''' </summary>
    ''' <param name="docHdr">Das Dokument nach deren Daten das Format aufgebaut werden soll.</param>
    ''' <param name="address">Die Adresse aus der die addressnummer ermittelt wird.</param>
    ''' <returns>Die formatierte Adressnummer.</returns>
    Private Function GetAddrNbr(ByVal docHdr As Api.Invoice.DocHdr, ByVal address As Api.Address.Address) As String

        If docHdr Is Nothing _
            Then Throw New ArgumentNullException(NameOf(docHdr))

        If address Is Nothing _
            Then Throw New ArgumentNullException(NameOf(address))

        Dim custNumber As New StringBuilder

        ' AutoAdressNbr is compared and padded through its ToString form, so its digit count
        ' decides the padding.
        If (address.AutoAdressNbr.ToString.Length < docHdr.DocParam.AdrLength) Then
            custNumber.Insert(0, "0", docHdr.DocParam.AdrLength - address.AutoAdressNbr.ToString.Length)
            custNumber.Append(address.AutoAdressNbr.ToString)
            Return custNumber.ToString
        ElseIf (address.AutoAdressNbr.ToString.Length > docHdr.DocParam.AdrLength) Then
            Throw New InvalidOperationException(String.Format(InvoiceStrings.ExceptionTextCustNrReweLengthOverTheLimit, address.AutoAdressNbr.ToString.Length, docHdr.DocParam.AdrLength))
        Else
            Return address.AutoAdressNbr.ToString
        End If

    End Function

    ''' <summary>
    ''' Formatiert die Gesamtnummer anhand der Parameter.
    ''' </summary>
    ''' <param name="docHdr">Das Dokument nach deren Daten das Format aufgebaut werden soll.</param>
    ''' <param name="address">Die Adresse aus der die addressnummer ermittelt wird.</param>
    ''' <returns>Die auf 26 Stellen aufgefüllte Gesamtnummer.</returns>
    Private Function GetFulllNbr(ByVal docHdr As Api.Invoice.DocHdr, ByVal address As Api.Address.Address) As String

        If docHdr Is Nothing _
            Then Throw New ArgumentNullException(NameOf(docHdr))

        If address Is Nothing _
            Then Throw New ArgumentNullException(NameOf(address))

        Dim str As String
        Dim qr As String

        ' BankAttnNbr always leads; AdrNbrFirst only decides whether the address number or the
        ' invoice number comes second.
        If (docHdr.DocParam.AdrNbrFirst = True) Then
            str = docHdr.DocParam.BankAttnNbr.ToString & GetAddrNbr(docHdr, address) & GetIvnNbr(docHdr)
        Else
            str = docHdr.DocParam.BankAttnNbr.ToString & GetIvnNbr(docHdr) & GetAddrNbr(docHdr, address)
        End If

        Dim sb As New StringBuilder

        ' Only shorter numbers are padded; anything of 26 or more characters passes through
        ' unchanged. For example, a 6-digit BankAttnNbr, a 4-digit address number and a 6-digit
        ' invoice number give 16 characters, so 10 zeros are prefixed.
        If (str.Length < 26) Then
            sb.Insert(0, "0", 26 - str.Length)
            sb.Append(str)
            qr = sb.ToString
        Else
            qr = str
        End If

        Return qr

    End Function

    ''' <summary>
    ''' Berechnet den Prüfziffer anhand der Qr-Referenz.
    ''' </summary>
    ''' <param name="fullNumber">Die Referenznummer ohne Prüfziffer.</param>
    ''' <returns>Die Prüfziffer.</returns>
    ''' <remarks>
    ''' Rekursives Modulo-10-Verfahren:
    ''' Die Ziffern werden von links nach rechts verarbeitet. Für jede Ziffer wird der neue Übertrag
    ''' aus der Tabelle am Kreuzungspunkt von Zeile gleich bisherigem Übertrag und Spalte gleich Ziffer gelesen.
    ''' Die Zeilen der Tabelle entstehen durch Verschieben der Folge:
    '''     0 9 4 6 8 2 7 1 3 5
    ''' Prüfziffer = (10 - Übertrag der letzten Ziffer) modulo 10
    '''     (Bei Übertrag 0 ist Prüfziffer also 0.)
    ''' </remarks>
    Private Function CalculateCheckDigit(ByVal fullNumber As String) As Integer

        Dim psrc(19) As Integer
        Dim carr(9, 9) As Integer
        Dim ziff(9) As Integer

        ziff(0) = 0
        ziff(1) = 9
        ziff(2) = 8
        ziff(3) = 7
        ziff(4) = 6
        ziff(5) = 5
        ziff(6) = 4
        ziff(7) = 3
        ziff(8) = 2
        ziff(9) = 1

        psrc(0) = 0
        psrc(1) = 9
        psrc(2) = 4
        psrc(3) = 6
        psrc(4) = 8
        psrc(5) = 2
        psrc(6) = 7
        psrc(7) = 1
        psrc(8) = 3
        psrc(9) = 5
        psrc(10) = 0
        psrc(11) = 9
        psrc(12) = 4
        psrc(13) = 6
        psrc(14) = 8
        psrc(15) = 2
        psrc(16) = 7
        psrc(17) = 1
        psrc(18) = 3
        psrc(19) = 5

        Dim k As Integer = 0 'Für die psrc-array

        For i = 0 To 9
            For j = 0 To 9
                ' psrc holds the sequence twice, so row i of carr is that sequence shifted left by
                ' i, as carr(i, j) = psrc(i + j). The largest index used is 9 + 9 = 18.
                carr(i, j) = psrc(k + j)
            Next
            k += 1
        Next

        Dim itm As String
        Dim itmNbr As Integer
        Dim remainder As Integer = 0
        Dim SearchAt As Integer

        For i = 1 To Len(fullNumber)
            itm = Right(Left(fullNumber, i), 1)
            ' Characters other than 0 to 9 are skipped and leave the carry unchanged.
            If itm >= "0" And itm <= "9" Then
                itmNbr = CInt(itm)
                SearchAt = carr(remainder, itmNbr)
                remainder = SearchAt
            End If
        Next

        ' ziff maps carry r to (10 - r) mod 10. For "1": carr(0, 1) = 9, and ziff(9) = 1, so the
        ' check digit is 1.
        CalculateCheckDigit = ziff(remainder)
    End Function

End Module
