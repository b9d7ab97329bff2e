''' <summary>
''' Extension methods that supply the address keys, addresses, waste type and display strings that
''' InvGenRecord.Init(ObjectItem) reads from a Parts.ObjectItem. Every method throws
''' ArgumentNullException for a null item. The invoice address falls back to the place address when
''' none is set, while HasInvAdr reports only whether a separate one exists. The address and object
''' type string helpers return Nothing when the underlying value is missing.
''' </summary>
Friend Module ObjectItemExtensions
  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetWasteType(ByVal objectItem As Parts.ObjectItem) As Balance.WasteType
	if objectItem is nothing  then
      Throw new ArgumentNullException("objectItem")
    end If

	' A blank waste type code yields Nothing without touching the balance manager.
	if String.IsNullOrWhiteSpace(objectItem.WasteTypeCode)  then
		return nothing
	end if

    ' If the application's balance manager is not a Balance.BalanceManager, no lookup is possible
    ' and Nothing is returned.
    Dim mng As Balance.BalanceManager = TryCast(objectItem.Manager.Application.BalanceManager, Balance.BalanceManager)
    If mng Is Nothing Then
      Return Nothing
    End If

    Return mng.WasteTypes.ItemByUk(objectItem.WasteTypeCode)
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetInvAdrKey(ByVal objectItem As Parts.ObjectItem) As Guid
	If objectItem Is Nothing Then
      Throw New ArgumentNullException("objectItem")
    End If

    ' The key follows the same choice as GetInvAdr; a null key on the chosen side gives
    ' Guid.Empty.
    If objectItem.InvoiceAdr IsNot Nothing Then
			Return objectItem.InvoiceAdrKey.GetValueOrDefault
		Else
			Return objectItem.PlaceAdrKey.GetValueOrDefault
		End If
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetInvAdr(ByVal objectItem As Parts.ObjectItem) As Address.Address
	If objectItem Is Nothing Then
      Throw New ArgumentNullException("objectItem")
    End If

    If objectItem.InvoiceAdr IsNot Nothing Then
			' TryCast yields Nothing when the stored address is not an Address.Address.
			Return TryCast(objectItem.InvoiceAdr, Address.Address)
		Else
			Return TryCast(objectItem.PlaceAdr, Address.Address)
		End If
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function HasInvAdr(ByVal objectItem As Parts.ObjectItem) As Boolean
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If

	If objectItem.InvoiceAdr IsNot Nothing  then
		return True
	else
		return False
	end if
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetAdrKey(ByVal objectItem As Parts.ObjectItem) As Guid
    If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
    ' A missing place key becomes Guid.Empty, so such items never match a non-empty address filter
    ' in InvGenSource.
    Return objectItem.PlaceAdrKey.GetValueOrDefault
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetLocation(ByVal objectItem As Parts.ObjectItem) As Address.Address
    If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
    ' Unlike GetInvAdr, this uses CType, so a place address of another type throws
    ' InvalidCastException instead of returning Nothing.
    Return CType(objectItem.PlaceAdr, Address.Address)
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetInvoicePerCode(ByVal objectItem As Parts.ObjectItem) As Address.InvCollective
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
    ' The collective code comes from the place address; without one the result is
    ' InvCollective.None.
    If objectItem.GetLocation IsNot Nothing Then
      Return objectItem.GetLocation.InvCollectiveRubbish
    End If
    Return Address.InvCollective.None
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetLocationString(ByVal objectItem As Parts.ObjectItem) As String
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
	
	If GetLocation(objectItem) IsNot Nothing  Then
		Return GetLocation(objectItem).ToString
	End If
	Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetInvoiceAdrString(ByVal objectItem As Parts.ObjectItem) As String
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
	
	' With the place-address fallback, this string equals GetLocationString when no invoice
	' address is set, and LogAdrText then omits the invoice line.
	If GetInvAdr(objectItem) IsNot Nothing  Then
		Return GetInvAdr(objectItem).ToString
	End If
	Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetObjectTypeString(ByVal objectItem As Parts.ObjectItem) As String
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
    If objectItem.ObjectType IsNot Nothing Then
      Return objectItem.ObjectType.ToString
    End If
    Return Nothing
  End Function

  <System.Runtime.CompilerServices.Extension()>
  Friend Function GetObjectItemString(ByVal objectItem As Parts.ObjectItem) As String
	If objectItem Is Nothing  Then
      Throw new ArgumentNullException("objectItem")
    End If
    ' The ID may be Nothing; InvGenSource also compares it to detect duplicate object items.
    Return objectItem.ObjectIDMan
  End Function
End Module
