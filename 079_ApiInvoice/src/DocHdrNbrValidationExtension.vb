' Extension method on DocHdr that checks the document, invoice and account numbers, asking the
' user through WPF message boxes. A number is checked only while its changed flag is set. A value
' that differs from its recorded original and already exists can be swapped for
' DocParam.GetNextNumber or rejected. A value outside the number range can be swapped or kept. The
' three numbers run in a fixed order, and each flag is cleared once its checks finish.
Imports System.Windows

Module DocHdrNbrValidationExtension

    ''' <summary>
    ''' Validates the DocNbr, InvNbr and AccNbr of the
    ''' specified invoice.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> _
    Friend Function ValidateDocHdrNumbers(ByVal doc As DocHdr) As Boolean
        ' A missing document and one flagged DoNotValidateNumbers both count as valid, with no
        ' dialog shown.
        If doc Is Nothing Then Return True
        If doc.DoNotValidateNumbers Then Return True

        ' All three numbers must be present before any duplicate or range check. A whitespace-only
        ' value counts as missing, and the caller gets False after an error box.
        If String.IsNullOrWhiteSpace(doc.InvNbr) OrElse String.IsNullOrWhiteSpace(doc.DocNr) OrElse String.IsNullOrWhiteSpace(doc.AccNbr) Then
            MessageBox.Show( _
                        InvoiceStrings.MsgMissingNumberEntry, _
                        InvoiceStrings.TitleMissingNumberEntry, _
                        MessageBoxButton.OK, _
                        MessageBoxImage.Error)
            Return False
        End If

        If doc.DocNbrChanged Then

            ' With no recorded original, the current value becomes the original, so a first check
            ' never reports the number as a duplicate of itself.
            If String.IsNullOrWhiteSpace(doc.OriginalDocNr) Then doc.OriginalDocNr = doc.DocNr

            If doc.DocNr <> doc.OriginalDocNr AndAlso doc.DocParam.ExistsNumber(DocSearchBy.DocNbr, doc.DocNr, True) Then
                Dim result As MessageBoxResult
                result = MessageBox.Show( _
                            String.Format(InvoiceStrings.MsgDocumentNumberExists, doc.DocNr), _
                            InvoiceStrings.TitleDocumentNumberExists, _
                            MessageBoxButton.YesNo, _
                            MessageBoxImage.Warning)

                If result = MessageBoxResult.Yes Then
                    doc.DocNr = doc.DocParam.GetNextNumber(DocSearchBy.DocNbr, True, False)
                Else
                    ' Declining returns False before the flag is cleared, so the same check runs
                    ' again on the next call. The invoice and account numbers are not checked in
                    ' this call.
                    Return False
                End If
            End If
            ' This range check also covers a number just taken from GetNextNumber above. Answering
            ' No keeps the out-of-range number, and validation can still succeed.
            If doc.DocParam.WithinNumberRange(DocSearchBy.DocNbr, doc.DocNr) = False Then
                If MessageBox.Show( _
                        String.Format(InvoiceStrings.MsgDocumentNbrOutOfRange, doc.DocNr), _
                        InvoiceStrings.TitleNbrOutOfRange, _
                        MessageBoxButton.YesNo, _
                        MessageBoxImage.Warning) = MessageBoxResult.Yes Then
                    doc.DocNr = doc.DocParam.GetNextNumber(DocSearchBy.DocNbr, True, False)
                End If
            End If
            ' The document number now counts as checked until something sets the flag again.
            doc.DocNbrChanged = False
        End If

        ' The invoice number follows the same duplicate-then-range steps and is reached only if
        ' the document number steps did not return False.
        If doc.InvNbrChanged Then

            If String.IsNullOrWhiteSpace(doc.OriginalInvNr) Then doc.OriginalInvNr = doc.InvNbr

            If doc.InvNbr <> doc.OriginalInvNr AndAlso doc.DocParam.ExistsNumber(DocSearchBy.InvNbr, doc.InvNbr, True) Then
                Dim result As MessageBoxResult
                result = MessageBox.Show( _
                            String.Format(InvoiceStrings.MsgInvoiceNumberExists, doc.InvNbr), _
                            InvoiceStrings.TitleInvoiceNumberExists, _
                            MessageBoxButton.YesNo, _
                            MessageBoxImage.Warning)

                If result = MessageBoxResult.Yes Then
                    doc.InvNbr = doc.DocParam.GetNextNumber(DocSearchBy.InvNbr, True, False)
                Else
                    Return False
                End If
            End If
            If doc.DocParam.WithinNumberRange(DocSearchBy.InvNbr, doc.InvNbr) = False Then
                If MessageBox.Show( _
                        String.Format(InvoiceStrings.MsgInvoiceNbrOutOfRange, doc.InvNbr), _
                        InvoiceStrings.TitleNbrOutOfRange, _
                        MessageBoxButton.YesNo, _
                        MessageBoxImage.Warning) = MessageBoxResult.Yes Then
                    doc.InvNbr = doc.DocParam.GetNextNumber(DocSearchBy.InvNbr, True, False)
                End If
            End If
            doc.InvNbrChanged = False
        End If

        ' The account number is checked last, with the same steps and the same rules on declining.
        If doc.AccNbrChanged Then

            If String.IsNullOrWhiteSpace(doc.OriginalAccNr) Then doc.OriginalAccNr = doc.AccNbr

            If doc.AccNbr <> doc.OriginalAccNr AndAlso doc.DocParam.ExistsNumber(DocSearchBy.AccNbr, doc.AccNbr, True) Then
                Dim result As MessageBoxResult
                result = MessageBox.Show( _
                            String.Format(InvoiceStrings.MsgAccNumberExists, doc.AccNbr), _
                            InvoiceStrings.TitleAccNumberExists, _
                            MessageBoxButton.YesNo, _
                            MessageBoxImage.Warning)

                If result = MessageBoxResult.Yes Then
                    doc.AccNbr = doc.DocParam.GetNextNumber(DocSearchBy.AccNbr, True, False)
                Else
                    Return False
                End If
            End If
            If doc.DocParam.WithinNumberRange(DocSearchBy.AccNbr, doc.AccNbr) = False Then
                If MessageBox.Show( _
                        String.Format(InvoiceStrings.MsgAccNumberOutOfRange, doc.AccNbr), _
                        InvoiceStrings.TitleNbrOutOfRange, _
                        MessageBoxButton.YesNo, _
                        MessageBoxImage.Warning) = MessageBoxResult.Yes Then
                    doc.AccNbr = doc.DocParam.GetNextNumber(DocSearchBy.AccNbr, True, False)
                End If
            End If
            doc.AccNbrChanged = False
        End If

        ' Each changed number was accepted, replaced, or kept out of range by the user's choice.
        Return True
    End Function

End Module
