Imports Ixtelix.Data
Imports Api.Address

Public Module DocHdrCopyExtensions

    ''' <summary>
    ''' Non-public properties are included, so history snapshots and rebuilt documents also carry
    ''' private and Friend values, matched by property name.
    ''' </summary>
    Private ReadOnly bindingFlagForCopy As Reflection.BindingFlags = _
                                       Reflection.BindingFlags.Instance Or _
                                       Reflection.BindingFlags.Public Or _
                                       Reflection.BindingFlags.NonPublic
    ''' <summary>
    ''' Only public properties are compared, so a change that exists only in a non-public property
    ''' never creates a new snapshot on its own.
    ''' </summary>
    Private ReadOnly bindingFlagForDiff As Reflection.BindingFlags = _
                                       Reflection.BindingFlags.Instance Or _
                                       Reflection.BindingFlags.Public
    Friend Property CopyInProgress As Boolean = False


#Region "History"
    ''' <summary>
    ''' Kopiert den Vorhandenen DocHdr in die angehängte Historie.
    ''' Zuerst wird ein Vergleich gemacht. Nur wenn es eine Unterschied gibt
    ''' Wird auch kopiert und gespeichert.
    ''' </summary>
    ''' <param name="docHdr">das existierende Dokumentenkopfsatz</param>
    ''' <remarks>
    ''' Speichert nur, wenn differenz hat.
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Friend Sub CopyToHist(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        ' A snapshot is written only when the current state differs from the newest stored one.
        ' Calling this repeatedly without edits adds nothing.
        If FindDifference(docHdr) Then
            ' The comparison must run before AddNew attaches the empty snapshot. Otherwise the
            ' empty snapshot would be among the snapshots FindDifference looks at.
            Dim newHist As DocHdrHist = docHdr.DocHdrHists.AddNew
            ' Properties with no same-named writable counterpart on DocHdrHist are skipped
            ' silently, so a new DocHdr property is not kept in history until the history type
            ' gets it too.
            Dim pis = docHdr.GetType.GetProperties(bindingFlagForCopy)
            For Each pi In pis
                Dim pHist = newHist.GetType.GetProperty(pi.Name, bindingFlagForCopy)
                If pHist IsNot Nothing AndAlso pHist.CanWrite Then
                    pHist.SetValue(newHist, pi.GetValue(docHdr))
                End If
            Next
            ' These are set after the reflection loop, so any same-named value copied by it is
            ' overwritten here.
            newHist.HistKeyFrom = docHdr.Key
            ' FindDifference picks the newest snapshot by this date, so it decides which snapshot
            ' the next comparison runs against.
            newHist.HistDate = Date.Now
            For Each dd As DocDetail In docHdr.DocDetails
                dd.CopyToHist(newHist)
            Next
            newHist.Save(False)
        End If
    End Sub

    ''' <summary>
    ''' Prüft ob es Änderungen gab
    ''' </summary>
    ''' <param name="docHdr"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' Änderungsdatum ist immer anders. Wird darum nicht verglichen.
    ''' </remarks>
    Private Function FindDifference(ByVal docHdr As DocHdr) As Boolean
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        'nur das neueste Hist analysieren
        Dim docHist As DocHdrHist = docHdr.DocHdrHists _
                                    .OrderBy(Function(itm) itm.HistDate) _
                                    .LastOrDefault
        'keine alte Version => Change
        If docHist Is Nothing Then Return True
        'anderen Anzahl Details
        If docHdr.DocDetails.Count <> docHist.DocDetailHists.Count Then Return True

        'Header analysieren
        Dim pis As System.Reflection.PropertyInfo() = _
                            docHdr.GetType.GetProperties(bindingFlagForDiff)
        For Each pi In pis
            ' User and date of the last edit change on every save, and a change of DocTypeKey
            ' alone is not treated as a difference. Names are matched case-insensitively.
            If Not String.Equals(pi.Name, NameOf(DocHdr.UserEdited), StringComparison.CurrentCultureIgnoreCase) AndAlso _
               Not String.Equals(pi.Name, NameOf(DocHdr.DateEdited), StringComparison.CurrentCultureIgnoreCase) AndAlso _
               Not String.Equals(pi.Name, NameOf(DocHdr.DocTypeKey), StringComparison.CurrentCultureIgnoreCase) Then
                Dim pHist = docHist.GetType.GetProperty(pi.Name, bindingFlagForDiff)
                ' Only properties the snapshot can store are compared, the same set that
                ' CopyToHist writes.
                If pHist IsNot Nothing AndAlso pHist.CanWrite Then
                    Dim value = pHist.GetValue(docHist)
                    ' Object.Equals compares boxed values and strings by value. Objects that do
                    ' not override Equals only match when they are the same instance.
                    If Not Object.Equals(value, pi.GetValue(docHdr)) Then
                        Return True
                    End If
                End If
            End If
        Next
        'Details analysieren
        For Each dd As DocDetail In docHdr.DocDetails
            For Each ddHist In docHist.DocDetailHists
                If dd.FindDifference(ddHist) Then Return True
            Next
        Next
        'keine Differenz gefunden
        Return False
    End Function

    ''' <summary>
    ''' kopiert aus einem History den Kopf zurück in einen DocHdr
    ''' und ruft den Rücksprung für die Details auf.
    ''' </summary>
    ''' <param name="histDoc">der zu kopierende Kopf</param>
    ''' <returns>der neu erstellte DocHdr</returns>
    ''' <remarks>
    ''' es wird nur der Kopf und ein Änderungsdatum ergänzt
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Friend Function CopyFromHist(ByVal histDoc As DocHdrHist) As DocHdr
        If histDoc Is Nothing Then Throw New ArgumentNullException(NameOf(histDoc))

        ' The rebuilt document is a new entry in the manager's DocHdrs. The snapshot itself is
        ' left unchanged.
        Dim curDoc As DocHdr = histDoc.Manager.DocHdrs.AddNew
        ' The parameter set goes first: taking over the addresses (DocTypeKey, InvAddressKey)
        ' reads its customer number type.
        Dim pis As System.Reflection.PropertyInfo() = _
                            histDoc.GetType.GetProperties(bindingFlagForCopy) _
                            .OrderBy(Function(pi) pi.Name <> NameOf(DocHdrHist.DocParamKey)).ToArray()
        For Each pi In pis
            ' DocNr and InvNbr are not taken from the snapshot, so the rebuilt document does not
            ' reuse the stored numbers.
            If Not String.Equals(pi.Name, NameOf(DocHdrHist.DocNr), StringComparison.CurrentCultureIgnoreCase) AndAlso _
               Not String.Equals(pi.Name, NameOf(DocHdrHist.InvNbr), StringComparison.CurrentCultureIgnoreCase) Then
                Dim pHist = curDoc.GetType.GetProperty(pi.Name, bindingFlagForCopy)
                If pHist IsNot Nothing AndAlso pHist.CanWrite Then
                    pHist.SetValue(curDoc, pi.GetValue(histDoc))
                End If
            End If
        Next
        ' Details are rebuilt after the header is filled, and each one is attached to curDoc.
        For Each hDt As DocDetailHist In histDoc.DocDetailHists
            hDt.CopyFromHist(curDoc)
        Next

        ' EndEdit runs only once header and details are complete.
        curDoc.EndEdit()
        Return curDoc
    End Function
#End Region


    ''' <summary>
    ''' Erstellt eine Kopie eines DocHdr
    ''' </summary>
    ''' <param name="docHdr">das Original</param>
    ''' <returns>die Kopie</returns>
    ''' <remarks>
    ''' Die Werte Kopien sind als Reset gekennzeichnet.
    ''' 
    ''' </remarks>
    <Runtime.CompilerServices.Extension>
    Public Function CopyDocHdr(ByVal docHdr As DocHdr) As DocHdr
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        ' The detail lines are copied one by one into the copy's own collection.
        Dim copy As DocHdr = docHdr.ShallowCopy
        For Each dtl As DocDetail In docHdr.DocDetails
            copy.DocDetails.Add(dtl.ShallowCopy)
        Next
        ' The copy starts as not completed and not delivered to accounting, whatever the state of
        ' the original.
        copy.InvCompleted = False
        copy.InvCompleteDate = Nothing
        copy.AccDelivered = False
        copy.AccDeliveredDate = Nothing

        Return copy
    End Function


#Region "Übertragung Adressen"

    ''' <summary>
    ''' Kopiert die Adressen, falls solche unter der Debitorennr. gefunden werden.
    ''' </summary>
    ''' <param name="docHdr"></param>
    <Runtime.CompilerServices.Extension>
    Public Sub CopyAdrToDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        'Die Adresse kann sich geändert haben. Das muss sofort beim Selektieren der Debitorennr nachgeführt werden.
        If docHdr.DocType IsNot Nothing Then
            ' All four in-document flags always follow the same DocType setting.
            docHdr.InvAdrInDoc = docHdr.DocType.AdrStorInDoc
            docHdr.DeliverAdrInDoc = docHdr.DocType.AdrStorInDoc
            docHdr.OwnerAdrInDoc = docHdr.DocType.AdrStorInDoc
            docHdr.InvDeliveryAdrInDoc = docHdr.DocType.AdrStorInDoc
            ' If storing addresses in the document is off, or there is no address object, the
            ' fields are cleared. The document then never keeps address text from a previous
            ' customer.
            If docHdr.DocType.AdrStorInDoc AndAlso docHdr.InvAddress IsNot Nothing Then
                CopyInvoiceAddressToDocHdr(docHdr)
            Else
                RemoveInvoiceAddressInDocHdr(docHdr)
            End If
            If docHdr.DocType.AdrStorInDoc AndAlso docHdr.DeliveryAddress IsNot Nothing Then
                CopyShippingAddressToDocHdr(docHdr)
            Else
                RemoveShippingAddressInDocHdr(docHdr)
            End If
            If docHdr.DocType.AdrStorInDoc AndAlso docHdr.OwnerAddress IsNot Nothing Then
                CopyOwnerAddressToDocHdr(docHdr)
            Else
                RemoveOwnerAddressInDocHdr(docHdr)
            End If
            If docHdr.DocType.AdrStorInDoc AndAlso docHdr.InvDeliveryAddress IsNot Nothing Then
                CopyInvoiceDeliveryAddressToDocHdr(docHdr)
            Else
                RemoveInvoiceDeliveryAddressInDocHdr(docHdr)
            End If
            docHdr.ResetAddresses()
        End If
    End Sub

    ''' <summary>
    ''' Kopiert die Adresse aus dem Address Objekt in die Adressfelder des DocHdr
    ''' </summary>
    ''' <param name="docHdr"></param>
    Private Sub CopyInvoiceAddressToDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        ' If InvAddress is not an Api.Address.Address, nothing is copied and the existing fields
        ' stay as they are.
        Dim adrFromHdr As Api.Address.Address = TryCast(docHdr.InvAddress, Api.Address.Address)
        If adrFromHdr IsNot Nothing Then
            docHdr.InvAdrName1 = adrFromHdr.Name1
            docHdr.InvAdrName2 = adrFromHdr.Name2
            docHdr.InvAdrName3 = adrFromHdr.Name3
            docHdr.InvAdrPlace = adrFromHdr.Place
            docHdr.InvAdrPObox = adrFromHdr.POBox
            docHdr.InvAdrStreet = adrFromHdr.Street
            docHdr.InvAdrZip = adrFromHdr.Zip
            docHdr.InvAdrCountry = adrFromHdr.CountryFull
            'beide Debitorennr sicherstellen
            Select Case docHdr.DocParam.GetCustTypeNr
                Case 1
                    docHdr.InvCustNo = adrFromHdr.AutoAdressNbr.ToString
                Case 2
                    docHdr.InvCustNo = adrFromHdr.CustNr
                Case 3
                    docHdr.InvCustNo = adrFromHdr.CustNrRewe
                Case Else
                    ' Any other value resets the parameter to 1 and falls back to AutoAdressNbr.
                    ' Later calls then take case 1.
                    docHdr.DocParam.SetCustTypeNr(1)
                    docHdr.InvCustNo = adrFromHdr.AutoAdressNbr.ToString
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Sorgt dafür das nach dem Wechseln der Debitorennummer und kein Adressobjekt
    ''' mehr vorhanden ist auch alle Adressfelder im Dokument geleert werden.
    ''' </summary>
    ''' <param name="docHdr">das Ziel, muss nicht stimmen</param>
    ''' <remarks></remarks>
    Private Sub RemoveInvoiceAddressInDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        docHdr.InvAdrName1 = Nothing
        docHdr.InvAdrName2 = Nothing
        docHdr.InvAdrName3 = Nothing
        docHdr.InvAdrPlace = Nothing
        docHdr.InvAdrPObox = Nothing
        docHdr.InvAdrStreet = Nothing
        docHdr.InvAdrZip = Nothing
        docHdr.InvAdrCountry = Nothing
        ' Only the invoice address has a customer number, so only this clear method empties one.
        docHdr.InvCustNo = Nothing
    End Sub
    ''' <summary>
    ''' Kopiert die Adresse aus dem Address Objekt in die Adressfelder des DocHdr
    ''' </summary>
    ''' <param name="docHdr"></param>
    Private Sub CopyShippingAddressToDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim adrFromDoc As Api.Address.Address = TryCast(docHdr.DeliveryAddress, Api.Address.Address)
        If adrFromDoc IsNot Nothing Then
            docHdr.DeliveryAdrName1 = adrFromDoc.Name1
            docHdr.DeliveryAdrName2 = adrFromDoc.Name2
            docHdr.DeliveryAdrName3 = adrFromDoc.Name3
            docHdr.DeliveryAdrPlace = adrFromDoc.Place
            docHdr.DeliveryAdrPObox = adrFromDoc.POBox
            docHdr.DeliveryAdrStreet = adrFromDoc.Street
            docHdr.DeliveryAdrZip = adrFromDoc.Zip
            docHdr.DeliveryAdrCountry = adrFromDoc.CountryFull
        End If
    End Sub
    ''' <summary>
    ''' Sorgt dafür das nach dem Wechseln der Debitorennummer und kein Adressobjekt
    ''' mehr vorhanden ist auch alle Adressfelder im Dokument geleert werden.
    ''' </summary>
    ''' <param name="docHdr">das Ziel, muss nicht stimmen</param>
    ''' <remarks></remarks>
    Private Sub RemoveShippingAddressInDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        docHdr.DeliveryAdrName1 = Nothing
        docHdr.DeliveryAdrName2 = Nothing
        docHdr.DeliveryAdrName3 = Nothing
        docHdr.DeliveryAdrPlace = Nothing
        docHdr.DeliveryAdrPObox = Nothing
        docHdr.DeliveryAdrStreet = Nothing
        docHdr.DeliveryAdrZip = Nothing
        docHdr.DeliveryAdrCountry = Nothing
    End Sub
    ''' <summary>
    ''' Kopiert die Adresse aus dem Address Objekt in die Adressfelder des DocHdr
    ''' </summary>
    ''' <param name="docHdr"></param>
    Private Sub CopyOwnerAddressToDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim adrFromDoc As Api.Address.Address = TryCast(docHdr.OwnerAddress, Api.Address.Address)
        If adrFromDoc IsNot Nothing Then
            docHdr.OwnerAdrName1 = adrFromDoc.Name1
            docHdr.OwnerAdrName2 = adrFromDoc.Name2
            docHdr.OwnerAdrName3 = adrFromDoc.Name3
            docHdr.OwnerAdrPlace = adrFromDoc.Place
            docHdr.OwnerAdrPObox = adrFromDoc.POBox
            docHdr.OwnerAdrStreet = adrFromDoc.Street
            docHdr.OwnerAdrZIP = adrFromDoc.Zip
            docHdr.OwnerAdrCountry = adrFromDoc.CountryFull
        End If
    End Sub
    ''' <summary>
    ''' Sorgt dafür das nach dem Wechseln der Debitorennummer und kein Adressobjekt
    ''' mehr vorhanden ist
    '''  auch alle Adressfelder im Dokument geleert werden.
    ''' </summary>
    ''' <param name="docHdr">das Ziel, muss nicht stimmen</param>
    ''' <remarks></remarks>
    Private Sub RemoveOwnerAddressInDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        docHdr.OwnerAdrName1 = Nothing
        docHdr.OwnerAdrName2 = Nothing
        docHdr.OwnerAdrName3 = Nothing
        docHdr.OwnerAdrPlace = Nothing
        docHdr.OwnerAdrPObox = Nothing
        docHdr.OwnerAdrStreet = Nothing
        docHdr.OwnerAdrZIP = Nothing
        docHdr.OwnerAdrCountry = Nothing
    End Sub


    ''' <summary>
    ''' Kopiert die Adresse aus dem Address Objekt in die Adressfelder des DocHdr
    ''' </summary>
    ''' <param name="docHdr"></param>
    Private Sub CopyInvoiceDeliveryAddressToDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        Dim adrFromDoc As Api.Address.Address = TryCast(docHdr.InvDeliveryAddress, Api.Address.Address)
        If adrFromDoc IsNot Nothing Then
            docHdr.InvDelAdrName1 = adrFromDoc.Name1
            docHdr.InvDelAdrName2 = adrFromDoc.Name2
            docHdr.InvDelAdrName3 = adrFromDoc.Name3
            docHdr.InvDelAdrPlace = adrFromDoc.Place
            docHdr.InvDelAdrPOBox = adrFromDoc.POBox
            docHdr.InvDelAdrStreet = adrFromDoc.Street
            docHdr.InvDelAdrZip = adrFromDoc.Zip
            docHdr.InvDelAdrCountry = adrFromDoc.CountryFull
        End If
    End Sub
    ''' <summary>
    ''' Sorgt dafür das nach dem Wechseln der Debitorennummer und kein Adressobjekt
    ''' mehr vorhanden ist
    '''  auch alle Adressfelder im Dokument geleert werden.
    ''' </summary>
    ''' <param name="docHdr">das Ziel, muss nicht stimmen</param>
    ''' <remarks></remarks>
    Private Sub RemoveInvoiceDeliveryAddressInDocHdr(ByVal docHdr As DocHdr)
        If docHdr Is Nothing Then Throw New ArgumentNullException(NameOf(docHdr))

        docHdr.InvDelAdrName1 = Nothing
        docHdr.InvDelAdrName2 = Nothing
        docHdr.InvDelAdrName3 = Nothing
        docHdr.InvDelAdrPlace = Nothing
        docHdr.InvDelAdrPOBox = Nothing
        docHdr.InvDelAdrStreet = Nothing
        docHdr.InvDelAdrZip = Nothing
        docHdr.InvDelAdrCountry = Nothing
    End Sub
#End Region

End Module
