' Resolves which address a cleaning record is billed to, and turns its address, object type and
' object id into display strings. An invoice address, when present, overrides the location
' address. GetInvAdrKey, GetInvAdr and HasInvAdr make that choice on whether AdrInv is set, and
' GetInvoicePerCode builds on GetInvAdr to pick that address's invoice grouping through
' GetInCollective. Every member throws ArgumentNullException when its argument is null.
Imports Api.Address
Imports Api.ContainersCleaning

Friend Module CleanedExtensions


#Region "Intern Extension-Methods"

    <Runtime.CompilerServices.Extension()>
    Friend Function GetInvAdrKey(cleaned As Cleaned) As Guid

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' The choice rests on AdrInv, not on AdrInvKey. If AdrInv is set but the key has no value,
        ' the key's default is returned rather than falling back to AdrKey.
        If cleaned.AdrInv IsNot Nothing Then
            Return cleaned.AdrInvKey.GetValueOrDefault
        Else
            Return cleaned.AdrKey
        End If

    End Function

    ''' <summary>
    ''' Retuniert die Inv-Adr eines Behälters.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Friend Function GetInvAdr(cleaned As Cleaned) As Api.Address.Address


        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' TryCast yields Nothing instead of throwing when the stored object is not an
        ' Api.Address.Address, so callers must handle a null result even when an address exists.
        If cleaned.AdrInv IsNot Nothing Then
            ' Invoice Address
            Return TryCast(cleaned.AdrInv, Api.Address.Address)
        Else
            ' Location Address
            Return TryCast(cleaned.Adr, Api.Address.Address)
        End If

    End Function

    ''' <summary>
    ''' Gibt zurück, ob der Container einen alternativen Abrechnungsort besitzt.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Friend Function HasInvAdr(cleaned As Cleaned) As Boolean

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        Return cleaned.AdrInv IsNot Nothing

    End Function


    <Runtime.CompilerServices.Extension()>
    Friend Function GetLocation(cleaned As Cleaned) As Api.Address.Address

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' Unlike GetInvAdr, CType throws InvalidCastException when Adr holds another type; a null
        ' Adr is returned as Nothing.
        Return CType(cleaned.Adr, Api.Address.Address)

    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function GetInvoicePerCode(cleaned As Cleaned) As InvCollective

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' Nothing here means no usable address could be resolved, and the grouping then comes back
        ' as Nothing. Example: a record with an invoice address and CleanedOnly True gets that
        ' invoice address's InvCollectiveCleaning.
        If cleaned.GetInvAdr IsNot Nothing Then
            Return cleaned.GetInvAdr.GetInCollective(cleaned.CleanedOnly)
        Else
            Return CType(Nothing, InvCollective)
        End If

    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function GetLocationString(cleaned As Cleaned) As String

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        If cleaned.GetLocation IsNot Nothing Then
            Return cleaned.GetLocation.ToString
        Else
            Return Nothing
        End If

    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function GetInvoiceAdrString(cleaned As Cleaned) As String

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        If cleaned.GetInvAdr IsNot Nothing Then
            Return cleaned.GetInvAdr.ToString
        Else
            Return Nothing
        End If

    End Function

    <Runtime.CompilerServices.Extension()>
    Friend Function GetObjectTypeString(cleaned As Cleaned) As String

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' Both the object item and its type must be present; if either is missing, the result is
        ' Nothing.
        If cleaned.ObjectItem IsNot Nothing AndAlso cleaned.ObjectItem.ObjectType IsNot Nothing Then
            Return cleaned.ObjectItem.ObjectType.ToString
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Gibt die ObjectItem-Id zurück.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Friend Function GetObjectItemString(cleaned As Cleaned) As String

        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If

        ' Returns an empty string, not Nothing, when there is no object item, unlike the other
        ' string getters in this module.
        If cleaned.ObjectItem Is Nothing Then
            Return ""
        Else
            Return cleaned.ObjectItem.ObjectIDMan
        End If

    End Function

#End Region

    ''' <summary>
    ''' The address's invoice grouping for a cleaning record: the cleaning setting for a record
    ''' that is a cleaning only, else the value material (exchange) setting.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Friend Function GetInCollective(adr As Api.Address.Address, cleanedOnly As Boolean) As InvCollective
        If adr Is Nothing Then Throw New ArgumentNullException(NameOf(adr))
        Return If(cleanedOnly, adr.InvCollectiveCleaning, adr.InvCollectiveValueMaterial)
    End Function

End Module
