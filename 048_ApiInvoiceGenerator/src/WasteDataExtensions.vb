' Extension methods that read invoice and location details of a WasteData record through its
' ObjectItem. Each method throws ArgumentNullException for a null record and treats a missing
' ObjectItem as absent data rather than an error. The invoice lookups use the item's InvoiceAdr
' when it is set and otherwise fall back to its PlaceAdr. The address, its key and its collective
' value therefore always come from the same choice. The string helpers build on GetInvAdr and
' GetLocation and return Nothing when no address is found.
Imports Api.Address
Imports Api.Balance
Imports Api.Parts

Friend Module WasteDataExtensions

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetObjectItem(ByVal wasteData As WasteData) As ObjectItem

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        ' CType passes a Nothing ObjectItem through as Nothing, and it throws InvalidCastException
        ' if the stored value is of another type.
        Return CType(wasteData.ObjectItem, ObjectItem)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetInvAdrKey(ByVal wasteData As WasteData) As System.Guid

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            ' Returning Nothing from a Guid function yields Guid.Empty, so callers cannot tell a
            ' missing item from an empty key.
            Return Nothing
        End If

        ' The test is on the InvoiceAdr object, not on InvoiceAdrKey. If InvoiceAdr is set but its
        ' key is null, the result is Guid.Empty rather than the place key.
        If CType(GetObjectItem(wasteData), Parts.ObjectItem).InvoiceAdr IsNot Nothing Then
            Return CType(GetObjectItem(wasteData), Parts.ObjectItem).InvoiceAdrKey.GetValueOrDefault()
        Else
            Return CType(GetObjectItem(wasteData), Parts.ObjectItem).PlaceAdrKey.GetValueOrDefault()
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetInvAdr(ByVal wasteData As WasteData) As Address.Address

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            Return Nothing
        End If

        If CType(GetObjectItem(wasteData), Parts.ObjectItem).InvoiceAdr IsNot Nothing Then
            ' TryCast gives Nothing when the address is not an Address.Address, so callers must
            ' still check the result for Nothing.
            Return TryCast(CType(GetObjectItem(wasteData), Parts.ObjectItem).InvoiceAdr, Address.Address)
        Else
            Return TryCast(CType(GetObjectItem(wasteData), Parts.ObjectItem).PlaceAdr, Address.Address)
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function HasInvAdr(ByVal wasteData As WasteData) As Boolean

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            Return False
        End If

        ' True only when InvoiceAdr itself is set. It is False when GetInvAdr would return the
        ' PlaceAdr fallback.
        If CType(GetObjectItem(wasteData), Parts.ObjectItem).InvoiceAdr IsNot Nothing Then
            Return True
        Else
            Return False
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetAdrKey(ByVal wasteData As WasteData) As System.Guid

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            Return Nothing
        End If

        ' Reads the place key directly, with no invoice fallback. A null key gives Guid.Empty.
        Return GetObjectItem(wasteData).PlaceAdrKey.GetValueOrDefault()

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetLocation(ByVal wasteData As WasteData) As Address.Address

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            Return Nothing
        End If

        ' Uses CType rather than TryCast, so an incompatible PlaceAdr throws here instead of
        ' returning Nothing.
        Return CType(GetObjectItem(wasteData).PlaceAdr, Address.Address)

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetInvoicePerCode(ByVal wasteData As WasteData) As Address.InvCollective

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        ' Follows GetInvAdr's fallback. With no InvoiceAdr, the value comes from the place
        ' address.
        If GetInvAdr(wasteData) IsNot Nothing Then
            Return GetInvAdr(wasteData).InvCollectiveRubbish
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetLocationString(ByVal wasteData As WasteData) As String

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        ' Nothing means there is no item or no place address. An address that formats to an empty
        ' string still returns that string.
        If GetLocation(wasteData) IsNot Nothing Then
            Return GetLocation(wasteData).ToString()
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetInvoiceAdrString(ByVal wasteData As WasteData) As String

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If GetInvAdr(wasteData) IsNot Nothing Then
            Return GetInvAdr(wasteData).ToString()
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetObjectTypeString(ByVal wasteData As WasteData) As String

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        ' AndAlso stops before ObjectType is read when there is no item.
        If wasteData.ObjectItem IsNot Nothing AndAlso GetObjectItem(wasteData).ObjectType IsNot Nothing Then
            Return GetObjectItem(wasteData).ObjectType.ToString()
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Friend Function GetObjectItemString(ByVal wasteData As WasteData) As String

        If wasteData Is Nothing Then
            Throw New ArgumentNullException(NameOf(wasteData))
        End If

        If wasteData.ObjectItem Is Nothing Then
            ' Returns an empty string rather than Nothing, unlike the other string helpers in this
            ' module.
            Return ""
        End If

        Return GetObjectItem(wasteData).ObjectIDMan

    End Function

End Module
