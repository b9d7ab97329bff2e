' Wraps one row of the cash device table as a bindable object: typed properties read and write
' columns through GetRowValue and SetRowValue, and related rows are looked up through the owning
' manager's application. The overridden OnPropertyChanged keeps derived state in step. Changing a
' customer slot key refreshes its shortened name, the weighing flag and the weighing device key
' keep each other consistent, and a new initial balance resets the actual balance and stamps its
' date. The VAT selection flag also adds or removes the device in the application's VAT conversion
' list. Receipt numbers are issued by counting upward from the actual or start number until the
' manager reports one as unused. Through the VAT conversion interface the device exposes its
' minimum-amount tax as the only tax slot, and SaveVat saves the row.
Imports Api.Common
Imports Api.Financial
Imports Api.Address
Imports Ixtelix.Data
Imports System.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Definition table for cash devices
''' </summary>
''' <remarks>
''' Tabelle: tblCashDevice
''' </remarks>
<DisplayName("Kassendefinition")> _
<Description("Tabelle: tblCashDevice. Definition table for cash devices")> _
<GridEditable(False)> _
<EntityClassMetadata(DataTableName:="CashDevice", _
                     TableName:="tblCashDevice", _
                     FilteringOnServer:=True, _
                     ConflictOption:=ConflictOption.OverwriteChanges)> _
Public Class CashDevice
Inherits DataRowObject(Of CashDeskManager)
Implements IVatConvertion

#Region " Private/Protected member "
''' <summary>
''' Cache for the application's address collection. It is filled on the first read of Addresses and
''' is not refreshed afterwards, so later lookups keep using the same collection instance.
''' </summary>
Private _addresses As Api.Address.Addresses
''' <summary>
''' Held only in memory, with no backing column, so it is never saved with the row and starts as
''' False for every new object.
''' </summary>
Private _isBusy As Boolean
''' <summary>
''' Like _isBusy, it lives only in memory. Nothing in this class reads it except the CancelProcess
''' getter, so its effect depends entirely on the code that sets and polls it.
''' </summary>
Private _cancelProcess As Boolean
#End Region

#Region " Ctors "
#End Region

#Region " Properties "
''' <summary>
''' Used only by the customer slot cases in OnPropertyChanged to resolve an address key to its name.
''' </summary>
Private ReadOnly Property Addresses() As Api.Address.Addresses
  Get
    If _addresses Is Nothing Then
      _addresses = Manager.Application.AddressManager.Addresses
    End If

    Return _addresses
  End Get
End Property

''' <summary>
''' Raises a notification only when the value really changes, so setting True twice yields one
''' notification. The name then passes through the overridden OnPropertyChanged, matches no case
''' there and goes straight to the base implementation.
''' </summary>
Public Property IsBusy() As Boolean
  Get
    Return _isBusy
  End Get
  Set(value As Boolean)
    If _isBusy <> value Then
      _isBusy = value
      OnPropertyChanged("IsBusy")
    End If
  End Set
End Property

''' <summary>
''' Same change-only notification pattern as IsBusy. Because it is not a row column, a cancel
''' request is lost when the object is recreated.
''' </summary>
Public Property CancelProcess() As Boolean
  Get
    Return _cancelProcess
  End Get
  Set(value As Boolean)
    If _cancelProcess <> value Then
      _cancelProcess = value
      OnPropertyChanged("CancelProcess")
    End If
  End Set
End Property

#End Region

#Region " Methods "

''' <summary>
''' Get next receipt number
''' </summary>
''' <returns>Next receipt number, respecting the possible existing</returns>
''' <remarks></remarks>
Public Function GetNextReceiptNumber() As Integer
  Dim result As Integer

  ' Without a manager there is no way to ask which receipt numbers already exist, so 0 is
  ' returned. For a start or actual number that is zero or positive, GetNextReceiptNr never
  ' returns less than 1, so 0 can be told apart from a real number.
  If Manager Is Nothing Then
    Return 0
  End If

  ' A zero actual number makes the search start at ReceiptNbrStart; otherwise the search starts at
  ' ReceiptNbrActual itself, and the loop moves past it if it already exists. Example: Actual = 0,
  ' Start = 100, with receipts 100 and 101 existing, gives 102. Actual = 57 with 57 existing gives
  ' 58.
  If ReceiptNbrActual = 0 Then
    result = GetNextReceiptNr(ReceiptNbrStart)
  Else
    result = GetNextReceiptNr(ReceiptNbrActual)
  End If

  ' The method only reads the counters. Neither ReceiptNbrActual nor ReceiptNbrEnd is written or
  ' compared here, so repeated calls return the same number until a receipt with that number
  ' exists or the actual counter changes.
  Return result
End Function

''' <summary>
''' Does not check Manager for Nothing itself; it relies on GetNextReceiptNumber having done so
''' before calling it.
''' </summary>
Private Function GetNextReceiptNr(ByVal rcptNr As Integer) As Integer
  Dim result As Integer

  result = rcptNr

  ' Promotes 0 to 1 so the search never hands out receipt number 0. Negative inputs are not
  ' adjusted and start the search below zero.
  If result = 0 Then
    result = 1
  End If

  ' Linear probe that makes one manager query per candidate. A run of n consecutive used numbers
  ' costs n + 1 lookups before the first free number is returned.
  While Manager.ExistsReceiptNr(result)
    result = result + 1
  End While

  Return result
End Function

Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
  Select Case propertyName
    Case "DefCustBut1"
      ' GetValueOrDefault turns a null key into Guid.Empty, so clearing a slot searches for
      ' Guid.Empty. When Find returns Nothing, the name column is blanked instead of keeping the
      ' previous customer's name.
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut1.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut1Name = String.Empty
      Else
        ' The shortened Name1 goes into DefCustBut1Name. For example, a 20-character name becomes
        ' its first 15 characters followed by "...".
        DefCustBut1Name = CutAddressName(adr.Name1)
      End If

    ' Same lookup-and-shorten pattern for slot 2. Each of the ten slots is handled on its own, so
    ' changing one key never touches another slot's name column.
    Case "DefCustBut2"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut2.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut2Name = String.Empty
      Else
        DefCustBut2Name = CutAddressName(adr.Name1)
      End If

    ' Slot 3; as in every slot case, a key that no longer matches an address results in an empty
    ' name rather than an error.
    Case "DefCustBut3"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut3.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut3Name = String.Empty
      Else
        DefCustBut3Name = CutAddressName(adr.Name1)
      End If

    ' Slot 4; the address lookup goes through the cached Addresses collection, so it needs the
    ' manager chain to be available the first time any slot changes.
    Case "DefCustBut4"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut4.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut4Name = String.Empty
      Else
        DefCustBut4Name = CutAddressName(adr.Name1)
      End If

    ' Slot 5; the shortened text always fits the 25-character limit declared for DefCustBut5Name,
    ' because CutAddressName never returns more than 18 characters for a longer name.
    Case "DefCustBut5"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut5.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut5Name = String.Empty
      Else
        DefCustBut5Name = CutAddressName(adr.Name1)
      End If

    ' Slot 6 follows the same rules as the earlier slots.
    Case "DefCustBut6"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut6.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut6Name = String.Empty
      Else
        DefCustBut6Name = CutAddressName(adr.Name1)
      End If

    ' Slot 7 follows the same rules as the earlier slots.
    Case "DefCustBut7"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut7.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut7Name = String.Empty
      Else
        DefCustBut7Name = CutAddressName(adr.Name1)
      End If

    ' Slot 8 follows the same rules as the earlier slots.
    Case "DefCustBut8"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut8.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut8Name = String.Empty
      Else
        DefCustBut8Name = CutAddressName(adr.Name1)
      End If

    ' Slot 9 follows the same rules as the earlier slots.
    Case "DefCustBut9"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut9.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut9Name = String.Empty
      Else
        DefCustBut9Name = CutAddressName(adr.Name1)
      End If

    ' Slot 10 is the last slot handled here. A further slot would need its own case here as well
    ' as its own key and name column pair below.
    Case "DefCustBut10"
      Dim adr As Api.Address.Address = Addresses.Find(DefCustBut10.GetValueOrDefault())
      If adr Is Nothing Then
        DefCustBut10Name = String.Empty
      Else
        DefCustBut10Name = CutAddressName(adr.Name1)
      End If

    ' Switching weighing off also removes the link to any scale, so a disabled weighing module
    ' never keeps a stale device key.
    Case "WithWeighing"
      If Not WithWeighing Then
        ' Stores Nothing rather than Guid.Empty. If this raises a "WeighingDeviceKey"
        ' notification, the next case compares Nothing with Guid.Empty; that comparison yields
        ' Nothing, which If treats as False, so WithWeighing is not switched back on and the two
        ' cases do not keep triggering each other.
        WeighingDeviceKey = Nothing
      End If

    Case "WeighingDeviceKey"
      ' Choosing a real scale key turns weighing on by itself; Guid.Empty counts as no scale. The
      ' Not WithWeighing test avoids a redundant write when weighing is already on.
      If (WeighingDeviceKey <> Guid.Empty) AndAlso Not WithWeighing Then
        WithWeighing = True
      End If

    ' --- This will be passed to the cash account to ensure initial balance will be taken
    '     into consideration as intial and actual balance

    Case "CashBalanceInit"
      ' Any balance that CashBalanceActual had built up is replaced by the new initial value; both
      ' start from the same amount.
      CashBalanceActual = CashBalanceInit
      ' Date.Now is local time, taken when the change is processed rather than when the row is
      ' saved.
      CashBalanceInitDate = Date.Now

      ' --- This will add or remove the row of CashDevice to vat convertion
    Case "IsSelectedForConvertion"

      ' Requires Manager and Manager.Application to be set. Because the IsSelectedForConvertion
      ' setter raises only on a real change, a device goes through this Add once each time it is
      ' switched on; a direct call with the same name would add it again.
      If IsSelectedForConvertion Then
        Manager.Application.ItemsForVatConvertion.Add(Me)
      Else
        Manager.Application.ItemsForVatConvertion.Remove(Me)
      End If

    ' -- Will be used to add min vat in convertion
    Case "CashMinVat"

      ' --- When the min vat is changed, then the DeviceRow representing this option
      '     for the cash defined must be updated.
      '     This is triggered by this property change - notification)
      OnPropertyChanged("Tax1")

  End Select

  ' Reached for every property name. This includes "Tax1", which the "CashMinVat" case raises
  ' again: that call re-enters this method, matches no case and arrives here. As a result, "Tax1"
  ' listeners are notified before the base sees "CashMinVat".
  MyBase.OnPropertyChanged(propertyName)

End Sub

''' <summary>
''' Shortens an address name for display in a customer slot. Name1 must not be Nothing, because
''' Length is read without a null check.
''' </summary>
Private Function CutAddressName(ByVal adrName As String) As String
  Dim stName As String = adrName

  ' Names longer than 16 characters are cut to their first 15 characters plus "...", 18 characters
  ' in total. For example, "ABCDEFGHIJKLMNOPQRST" (20 characters) becomes "ABCDEFGHIJKLMNO...". A
  ' name of exactly 16 characters is kept whole.
  If adrName.Length > 16 Then
    stName = adrName.Substring(0, 15) + "..."
  End If

  Return stName
End Function

''' <summary>
''' Any text rendering of the device shows its name, for example in a list bound without a display
''' member. An unset name comes back as the "" fallback given in the DeviceName getter.
''' </summary>
Public Overrides Function ToString() As String
  Return Me.DeviceName
End Function

''' <summary>
''' Row-level check with a single rule: the workstation stored in UsedOnDevice must not be reported
''' as used by the device collection.
''' </summary>
Protected Overrides Function Validating() As Boolean
  Dim result As Boolean = True

  ' Whether this row itself is excluded from the search depends on ExistsUsedOnDevice. The error
  ' is attached to the UsedOnDevice column, so a bound editor can mark that specific field.
  If Manager.CashDevices.ExistsUsedOnDevice(UsedOnDevice) Then
    SetColumnError("This pc is used on another device", "UsedOnDevice")
    result = False
  End If

  Return result
End Function

''' <summary>
''' Always reports success without touching the related journals, predefined parts or journalized
''' data; no dependent rows are removed from here.
''' </summary>
Protected Overrides Function DeleteReferenceData() As Boolean

  Return True

End Function

''' <summary>
''' Always reports success. The relation collections created by CashJournals, PreDefParts and
''' Journalizeds are not saved by this method.
''' </summary>
Protected Overrides Function SaveReferenceData() As Boolean

  Return True

End Function

#End Region

#Region " IVatConvertion Implementation "
''' <summary>
''' The VAT conversion list shows the device under its DeviceName.
''' </summary>
Public ReadOnly Property Name() As String Implements IVatConvertion.Name
  Get
    Return DeviceName
  End Get
End Property

''' <summary>
''' The only tax slot this class fills; it maps to the minimum-amount VAT.
''' </summary>
Public Property Tax1() As Object Implements IVatConvertion.Tax1
  Get
    ' Returns the looked-up tax row as Object, or Nothing when the key is empty or the financial
    ' manager is unavailable.
    Return CashMinVat
  End Get

  Set(value As Object)
    ' Anything that is not a Tax, including Nothing, clears the key to Guid.Empty rather than to a
    ' null value.
    Dim taxItem As Tax = TryCast(value, Tax)
    ' Writing through CashMinVatKey passes the relation name "CashMinVat", the same name under
    ' which the CashMinVat property caches its looked-up row.
    CashMinVatKey = If(taxItem Is Nothing, Guid.Empty, taxItem.Key)

  End Set
End Property


''' <summary>
''' Tax2, Tax3 and Tax4 exist only to satisfy the interface: their getters always return Nothing and
''' their setters discard the value.
''' </summary>
Public Property Tax2() As Object Implements IVatConvertion.Tax2
  Get
    Return Nothing
  End Get

  Set(value As Object)
  End Set
End Property

Public Property Tax3() As Object Implements IVatConvertion.Tax3
  Get
    Return Nothing
  End Get

  Set(value As Object)
  End Set
End Property

Public Property Tax4() As Object Implements IVatConvertion.Tax4
  Get
    Return Nothing
  End Get

  Set(value As Object)
  End Set
End Property


''' <summary>
''' Drives membership in the application's VAT conversion list through the "IsSelectedForConvertion"
''' case of OnPropertyChanged.
''' </summary>
Public Property IsSelectedForConvertion() As Boolean Implements IVatConvertion.IsSelectedForConvertion
  Get
    Return _IsSelectedForConvertion

  End Get
  Set(Value As Boolean)
    ' Object.Equals on the two boxed Booleans compares their values. Because of this guard, the
    ' list Add or Remove runs only when the selection actually changes.
    If Not Object.Equals(_IsSelectedForConvertion, Value) Then
      _IsSelectedForConvertion = Value
      OnPropertyChanged("IsSelectedForConvertion")
    End If
  End Set
End Property
''' <summary>
''' Backing field that lives only in memory, with no column, so the selection starts as False for
''' every new object and is not saved.
''' </summary>
Private _IsSelectedForConvertion As Boolean

#End Region

#Region " IVatConvertion Implementation "

''' <summary>
''' Saves the row so that a tax key written through Tax1 during VAT conversion is stored; what the
''' False argument controls is decided inside Save.
''' </summary>
Public Sub SaveVat() Implements IVatConvertion.SaveVat
  Save(False)

End Sub

#End Region

#Region " Relations "

<DisplayName("Kassenjournal")> _
<Browsable(False)> _
Public ReadOnly Property CashJournals() As CashJournals
  Get
    ' Creates the journal collection on first access, with the manager and this device as its
    ' parent, and caches it under "CashJournals". Later reads return the same instance until the
    ' cache entry is replaced.
    If GetRelObject(Of CashJournals)("CashJournals") Is Nothing Then
      SetRelObject("CashJournals", New CashJournals(Manager, Me))
    End If
    Return GetRelObject(Of CashJournals)("CashJournals")
  End Get
End Property

<DisplayName("Kassen-Artikel zuordnung")> _
<Browsable(False)> _
Public ReadOnly Property PreDefParts() As PreDefParts
  Get
    ' Same create-once pattern for the predefined parts assigned to this device, cached under
    ' "PreDefParts".
    If GetRelObject(Of PreDefParts)("PreDefParts") Is Nothing Then
      SetRelObject("PreDefParts", New PreDefParts(Manager, Me))
    End If
    Return GetRelObject(Of PreDefParts)("PreDefParts")
  End Get
End Property

<DisplayName("Journalisierungsdaten")> _
<Browsable(False)> _
Public ReadOnly Property Journalizeds() As Journalizeds
  Get
    ' Same create-once pattern for journalized data, cached under "Journalizeds"; the Manager
    ' reference is passed as it is, even if it is Nothing.
    If GetRelObject(Of Journalizeds)("Journalizeds") Is Nothing Then
      SetRelObject("Journalizeds", New Journalizeds(Manager, Me))
    End If
    Return GetRelObject(Of Journalizeds)("Journalizeds")
  End Get
End Property

#End Region

#Region " Columns "

<DisplayName("Key")> _
<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
<Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
<Editable(True)> _
<Browsable(False)> _
Public ReadOnly Property Key() As Guid
  Get
    ' The primary key has no setter, so this class can only read it; the metadata hides it from
    ' generated fields, filters and search.
    Return GetRowValue(Of Guid)("Key")
  End Get
End Property

<DisplayName("Name der Kasse")> _
<Description("Feld: DeviceName. Devicename <caption=Name der Kasse> <fielduse=edit> <prompt=Eindeutiger Kassenname> <sort=2>")> _
<Display(Name:="Name der Kasse", Description:="Devicename", ShortName:="Name der Kasse", Prompt:="Eindeutiger Kassenname", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="DeviceName", Usage:=Usage.Edit, MaxLength:=25)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DeviceName() As String
  Get
    ' The "" argument is the fallback for an empty column. ToString and the interface Name pass
    ' this value on, so they return "" rather than Nothing for an unnamed device.
    Return Me.GetRowValue(Of String)("DeviceName", "")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DeviceName", value)
  End Set
End Property

<DisplayName("Kasse-ID")> _
<Description("Feld: DeviceID. possible device id <caption=Kasse-ID> <fielduse=edit> <prompt=ID der Kasse> <sort=3>")> _
<Display(Name:="Kasse-ID", Description:="possible device id", ShortName:="Kasse-ID", Prompt:="ID der Kasse", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="DeviceID", Usage:=Usage.Edit, MaxLength:=25)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DeviceID() As String
  Get
    ' No fallback is given here, unlike DeviceName, so an empty column comes back as whatever
    ' GetRowValue returns by default.
    Return GetRowValue(Of String)("DeviceID")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DeviceID", value)
  End Set
End Property

<DisplayName("Abeitsplatz")> _
<Description("Feld: UsedOnDevice. Used on which PC Device <caption=Abeitsplatz> <fielduse=edit> <prompt=Eingesetzt am Arbeitsplatz> <sort=4>")> _
<Display(Name:="Abeitsplatz", Description:="Used on which PC Device", ShortName:="Abeitsplatz", Prompt:="Eingesetzt am Arbeitsplatz", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="UsedOnDevice", Usage:=Usage.Edit, MaxLength:=50)> _
<Editable(True)> _
<Browsable(True)> _
Public Property UsedOnDevice() As String
  Get
    ' This is the value that Validating checks against the other devices, so two device rows
    ' cannot pass validation with the same workstation.
    Return GetRowValue(Of String)("UsedOnDevice")
  End Get
  Set(value As String)
    SetRowValue(Of String)("UsedOnDevice", value)
  End Set
End Property

<DisplayName("Letzter Start")> _
<Description("Feld: LastTimeUsed. Last time started <caption=Letzter Start> <fielduse=view> <prompt=Letzter Start der Kasse> <sort=5>")> _
<Display(Name:="Letzter Start", Description:="Last time started", ShortName:="Letzter Start", Prompt:="Letzter Start der Kasse", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="LastTimeUsed", Usage:=Usage.View)> _
<Editable(False)> _
<Browsable(True)> _
Public Property LastTimeUsed() As Date?
  Get
    ' Marked as view-only and not editable in the metadata, but the setter is public, so code can
    ' still update the start time.
    Return GetRowValue(Of Date?)("LastTimeUsed")
  End Get
  Set(value As Date?)
    SetRowValue(Of Date?)("LastTimeUsed", value)
  End Set
End Property

<DisplayName("Mit Wägemodul")> _
<Description("Feld: WithWeighing. with conected weighing module <caption=Mit Wägemodul> <fielduse=edit> <prompt=Mit angeschlossenem Wägemodul> <sort=6>")> _
<Display(Name:="Mit Wägemodul", Description:="with conected weighing module", ShortName:="Mit Wägemodul", Prompt:="Mit angeschlossenem Wägemodul", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="WithWeighing", Usage:=Usage.Edit)> _
<Editable(True)> _
<Browsable(True)> _
Public Property WithWeighing() As Boolean
  Get
    ' Defaults to False for an empty column. In OnPropertyChanged, setting this to False clears
    ' WeighingDeviceKey, and choosing a key sets it to True.
    Return Me.GetRowValue(Of Boolean)("WithWeighing", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("WithWeighing", value)
  End Set
End Property

<DisplayName("Waage")> _
<Description("Feld: WeighingDeviceKey. conected weighing device <caption=Waage> <fielduse=edit> <prompt=angeschlossene Waage> <sort=7>")> _
<Display(Name:="Waage", Description:="conected weighing device", ShortName:="Waage", Prompt:="angeschlossene Waage", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property WeighingDeviceKey() As Guid?
  Get
    ' The raw key is hidden from generated UI; the WeighingDevice property below carries the
    ' visible field for the same column.
    Return GetRowValue(Of Guid?)("WeighingDeviceKey")
  End Get
  Set(value As Guid?)
    ' The third argument names the relation "WeighingDevice", the same name under which
    ' WeighingDevice caches its looked-up row.
    Me.SetRowValue(Of Guid?)("WeighingDeviceKey", value, "WeighingDevice")
  End Set
End Property

<DisplayName("Waage")> _
<Description("Feld: WeighingDeviceKey. conected weighing device <caption=Waage> <fielduse=edit> <prompt=angeschlossene Waage> <sort=7>")> _
<Display(Name:="Waage", Description:="conected weighing device", ShortName:="Waage", Prompt:="angeschlossene Waage", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property WeighingDevice() As DataRowObject
  Get
    ' On a cache miss, each missing link in the manager chain returns Nothing without caching
    ' anything, so a later read retries once the managers are available.
    If GetRelObject(Of DataRowObject)("WeighingDevice") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.StationaryWeighingManager Is Nothing Then
        Return Nothing
      End If
      ' Finds the scale by its Key in the stationary weighing manager's devices. If FindItem finds
      ' nothing, the cache stays empty and every later read searches again.
      SetRelObject("WeighingDevice", Manager.Application.StationaryWeighingManager.WeighingDevices.FindItem("Key", WeighingDeviceKey))
    End If
    Return GetRelObject(Of DataRowObject)("WeighingDevice")
  End Get
End Property

<DisplayName("Standort")> _
<Description("Feld: Place. possible place <caption=Standort> <fielduse=edit> <prompt=Standort der Kasse> <sort=8>")> _
<Display(Name:="Standort", Description:="possible place", ShortName:="Standort", Prompt:="Standort der Kasse", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="Place", Usage:=Usage.Edit, MaxLength:=50)> _
<Editable(True)> _
<Browsable(True)> _
Public Property Place() As String
  Get
    ' Free-text location of the device, declared with at most 50 characters.
    Return GetRowValue(Of String)("Place")
  End Get
  Set(value As String)
    SetRowValue(Of String)("Place", value)
  End Set
End Property

<DisplayName("Kassenkonto")> _
<Description("Feld: CashAccountKey. key to account <caption=Kassenkonto> <fielduse=edit> <prompt=Buchhaltungskonto der Kasse> <sort=9>")> _
<Display(Name:="Kassenkonto", Description:="key to account", ShortName:="Kassenkonto", Prompt:="Buchhaltungskonto der Kasse", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashAccountKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property CashAccountKey() As Guid?
  Get
    ' Hidden key to the accounting account; the visible field is the CashAccount lookup.
    Return GetRowValue(Of Guid?)("CashAccountKey")
  End Get
  Set(value As Guid?)
    ' Passes the relation name "CashAccount", matching the cache name that CashAccount uses.
    Me.SetRowValue(Of Guid?)("CashAccountKey", value, "CashAccount")
  End Set
End Property

<DisplayName("Kassenkonto")> _
<Description("Feld: CashAccountKey. key to account <caption=Kassenkonto> <fielduse=edit> <prompt=Buchhaltungskonto der Kasse> <sort=9>")> _
<Display(Name:="Kassenkonto", Description:="key to account", ShortName:="Kassenkonto", Prompt:="Buchhaltungskonto der Kasse", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashAccountKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property CashAccount() As DataRowObject
  Get
    ' Same guarded lazy lookup as WeighingDevice, but the search is in the financial manager's
    ' account list.
    If GetRelObject(Of DataRowObject)("CashAccount") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.FinancialManager Is Nothing Then
        Return Nothing
      End If
      ' An account key that is null or unknown leaves the cache empty, so CashAccount keeps
      ' returning Nothing and searching again on each read.
      SetRelObject("CashAccount", Manager.Application.FinancialManager.Accounts.FindItem("Key", CashAccountKey))
    End If
    Return GetRelObject(Of DataRowObject)("CashAccount")
  End Get
End Property

<DisplayName("Zahlungskonditionen")> _
<Description("Feld: StdPayTermsKey. key to pament terms <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Zahlungskonditionen> <sort=10>")> _
<Display(Name:="Zahlungskonditionen", Description:="key to pament terms", ShortName:="Zahlungskonditionen", Prompt:="Zahlungskonditionen", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="StdPayTermsKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property StdPayTermsKey() As Guid?
  Get
    ' Hidden key to the default payment terms of this device.
    Return GetRowValue(Of Guid?)("StdPayTermsKey")
  End Get
  Set(value As Guid?)
    ' Passes the relation name "StdPayTerms", matching the cache name of the StdPayTerms lookup.
    Me.SetRowValue(Of Guid?)("StdPayTermsKey", value, "StdPayTerms")
  End Set
End Property

<DisplayName("Zahlungskonditionen")> _
<Description("Feld: StdPayTermsKey. key to pament terms <caption=Zahlungskonditionen> <fielduse=edit> <prompt=Zahlungskonditionen> <sort=10>")> _
<Display(Name:="Zahlungskonditionen", Description:="key to pament terms", ShortName:="Zahlungskonditionen", Prompt:="Zahlungskonditionen", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="StdPayTermsKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPaymentTerms", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property StdPayTerms() As DataRowObject
  Get
    ' Payment terms come from the financial manager, the same manager that supplies accounts and
    ' taxes.
    If GetRelObject(Of DataRowObject)("StdPayTerms") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.FinancialManager Is Nothing Then
        Return Nothing
      End If
      ' The lookup uses the "Key" field of the payment terms list, whichever value StdPayTermsKey
      ' currently holds.
      SetRelObject("StdPayTerms", Manager.Application.FinancialManager.PaymentTerms.FindItem("Key", StdPayTermsKey))
    End If
    Return GetRelObject(Of DataRowObject)("StdPayTerms")
  End Get
End Property

<DisplayName("Adresse 1")> _
<Description("Feld: DefCustBut1. key to adress 1 <caption=Adresse 1> <fielduse=hidden> <prompt=erste Adresse> <sort=11>")> _
<Display(Name:="Adresse 1", Description:="key to adress 1", ShortName:="Adresse 1", Prompt:="erste Adresse", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut1", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut1() As Guid?
  Get
    ' A null value means the first customer slot is empty; the OnPropertyChanged case for this
    ' slot looks it up as Guid.Empty.
    Return GetRowValue(Of Guid?)("DefCustBut1")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut1", value)
  End Set
End Property

<DisplayName("Name 1")> _
<Description("Feld: DefCustBut1Name. name of button <caption=Name 1> <fielduse=hidden> <prompt=Name des Buttone> <sort=12>")> _
<Display(Name:="Name 1", Description:="name of button", ShortName:="Name 1", Prompt:="Name des Buttone", Order:=12, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut1Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut1Name() As String
  Get
    ' Derived column that OnPropertyChanged fills from the address name. A value written here
    ' directly is replaced the next time a "DefCustBut1" change is processed.
    Return GetRowValue(Of String)("DefCustBut1Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut1Name", value)
  End Set
End Property

<DisplayName("Adresse 2")> _
<Description("Feld: DefCustBut2. key to adress 2 <caption=Adresse 2> <fielduse=hidden> <prompt=zweite Adresse> <sort=13>")> _
<Display(Name:="Adresse 2", Description:="key to adress 2", ShortName:="Adresse 2", Prompt:="zweite Adresse", Order:=13, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut2", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut2() As Guid?
  Get
    ' Key of the address in the second customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut2")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut2", value)
  End Set
End Property

<DisplayName("Name 2")> _
<Description("Feld: DefCustBut2Name. name of button <caption=Name 2> <fielduse=hidden> <prompt=Name des Buttone> <sort=14>")> _
<Display(Name:="Name 2", Description:="name of button", ShortName:="Name 2", Prompt:="Name des Buttone", Order:=14, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut2Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut2Name() As String
  Get
    ' Shortened name for slot 2, refreshed from DefCustBut2.
    Return GetRowValue(Of String)("DefCustBut2Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut2Name", value)
  End Set
End Property

<DisplayName("Adresse 3")> _
<Description("Feld: DefCustBut3. key to adress 3 <caption=Adresse 3> <fielduse=hidden> <prompt=dritteAdresse> <sort=15>")> _
<Display(Name:="Adresse 3", Description:="key to adress 3", ShortName:="Adresse 3", Prompt:="dritteAdresse", Order:=15, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut3", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut3() As Guid?
  Get
    ' Key of the address in the third customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut3")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut3", value)
  End Set
End Property

<DisplayName("Name 3")> _
<Description("Feld: DefCustBut3Name. name of button <caption=Name 3> <fielduse=hidden> <prompt=Name des Buttone> <sort=16>")> _
<Display(Name:="Name 3", Description:="name of button", ShortName:="Name 3", Prompt:="Name des Buttone", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut3Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut3Name() As String
  Get
    ' Shortened name for slot 3, refreshed from DefCustBut3.
    Return GetRowValue(Of String)("DefCustBut3Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut3Name", value)
  End Set
End Property

<DisplayName("Adresse 4")> _
<Description("Feld: DefCustBut4. key to adress 4 <caption=Adresse 4> <fielduse=hidden> <prompt=vierte Adresse> <sort=17>")> _
<Display(Name:="Adresse 4", Description:="key to adress 4", ShortName:="Adresse 4", Prompt:="vierte Adresse", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut4", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut4() As Guid?
  Get
    ' Key of the address in the fourth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut4")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut4", value)
  End Set
End Property

<DisplayName("Name 4")> _
<Description("Feld: DefCustBut4Name. name of button <caption=Name 4> <fielduse=hidden> <prompt=Name des Buttone> <sort=18>")> _
<Display(Name:="Name 4", Description:="name of button", ShortName:="Name 4", Prompt:="Name des Buttone", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut4Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut4Name() As String
  Get
    ' Shortened name for slot 4, refreshed from DefCustBut4.
    Return GetRowValue(Of String)("DefCustBut4Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut4Name", value)
  End Set
End Property

<DisplayName("Adresse 5")> _
<Description("Feld: DefCustBut5. key to adress 5 <caption=Adresse 5> <fielduse=hidden> <prompt=fünfte Adresse> <sort=19>")> _
<Display(Name:="Adresse 5", Description:="key to adress 5", ShortName:="Adresse 5", Prompt:="fünfte Adresse", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut5", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut5() As Guid?
  Get
    ' Key of the address in the fifth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut5")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut5", value)
  End Set
End Property

<DisplayName("Name 5")> _
<Description("Feld: DefCustBut5Name. name of button <caption=Name 5> <fielduse=hidden> <prompt=Name des Buttone> <sort=20>")> _
<Display(Name:="Name 5", Description:="name of button", ShortName:="Name 5", Prompt:="Name des Buttone", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut5Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut5Name() As String
  Get
    ' Shortened name for slot 5, refreshed from DefCustBut5.
    Return GetRowValue(Of String)("DefCustBut5Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut5Name", value)
  End Set
End Property

<DisplayName("Adresse 6")> _
<Description("Feld: DefCustBut6. key to adress 6 <caption=Adresse 6> <fielduse=hidden> <prompt=fünfte Adresse> <sort=21>")> _
<Display(Name:="Adresse 6", Description:="key to adress 6", ShortName:="Adresse 6", Prompt:="fünfte Adresse", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut6", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut6() As Guid?
  Get
    ' Key of the address in the sixth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut6")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut6", value)
  End Set
End Property

<DisplayName("Name 6")> _
<Description("Feld: DefCustBut6Name. name of button <caption=Name 6> <fielduse=hidden> <prompt=Name des Buttone> <sort=22>")> _
<Display(Name:="Name 6", Description:="name of button", ShortName:="Name 6", Prompt:="Name des Buttone", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut6Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut6Name() As String
  Get
    ' Shortened name for slot 6.
    Return GetRowValue(Of String)("DefCustBut6Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut6Name", value)
  End Set
End Property

<DisplayName("Adresse 7")> _
<Description("Feld: DefCustBut7. key to adress 7 <caption=Adresse 7> <fielduse=hidden> <prompt=fünfte Adresse> <sort=23>")> _
<Display(Name:="Adresse 7", Description:="key to adress 7", ShortName:="Adresse 7", Prompt:="fünfte Adresse", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut7", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut7() As Guid?
  Get
    ' Key of the address in the seventh customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut7")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut7", value)
  End Set
End Property

<DisplayName("Name 7")> _
<Description("Feld: DefCustBut7Name. name of button <caption=Name 7> <fielduse=hidden> <prompt=Name des Buttone> <sort=24>")> _
<Display(Name:="Name 7", Description:="name of button", ShortName:="Name 7", Prompt:="Name des Buttone", Order:=24, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut7Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut7Name() As String
  Get
    ' Shortened name for slot 7.
    Return GetRowValue(Of String)("DefCustBut7Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut7Name", value)
  End Set
End Property

<DisplayName("Adresse 8")> _
<Description("Feld: DefCustBut8. key to adress 8 <caption=Adresse 8> <fielduse=hidden> <prompt=fünfte Adresse> <sort=25>")> _
<Display(Name:="Adresse 8", Description:="key to adress 8", ShortName:="Adresse 8", Prompt:="fünfte Adresse", Order:=25, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut8", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut8() As Guid?
  Get
    ' Key of the address in the eighth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut8")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut8", value)
  End Set
End Property

<DisplayName("Name 8")> _
<Description("Feld: DefCustBut8Name. name of button <caption=Name 8> <fielduse=hidden> <prompt=Name des Buttone> <sort=26>")> _
<Display(Name:="Name 8", Description:="name of button", ShortName:="Name 8", Prompt:="Name des Buttone", Order:=26, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut8Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut8Name() As String
  Get
    ' Shortened name for slot 8.
    Return GetRowValue(Of String)("DefCustBut8Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut8Name", value)
  End Set
End Property

<DisplayName("Adresse 9")> _
<Description("Feld: DefCustBut9. key to adress 9 <caption=Adresse 9> <fielduse=hidden> <prompt=fünfte Adresse> <sort=27>")> _
<Display(Name:="Adresse 9", Description:="key to adress 9", ShortName:="Adresse 9", Prompt:="fünfte Adresse", Order:=27, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut9", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut9() As Guid?
  Get
    ' Key of the address in the ninth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut9")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut9", value)
  End Set
End Property

<DisplayName("Name 9")> _
<Description("Feld: DefCustBut9Name. name of button <caption=Name 9> <fielduse=hidden> <prompt=Name des Buttone> <sort=28>")> _
<Display(Name:="Name 9", Description:="name of button", ShortName:="Name 9", Prompt:="Name des Buttone", Order:=28, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut9Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut9Name() As String
  Get
    ' Shortened name for slot 9.
    Return GetRowValue(Of String)("DefCustBut9Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut9Name", value)
  End Set
End Property

<DisplayName("Adresse 10")> _
<Description("Feld: DefCustBut10. key to adress 10 <caption=Adresse 10> <fielduse=hidden> <prompt=fünfte Adresse> <sort=29>")> _
<Display(Name:="Adresse 10", Description:="key to adress 10", ShortName:="Adresse 10", Prompt:="fünfte Adresse", Order:=29, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut10", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut10() As Guid?
  Get
    ' Key of the address in the tenth customer slot.
    Return GetRowValue(Of Guid?)("DefCustBut10")
  End Get
  Set(value As Guid?)
    SetRowValue(Of Guid?)("DefCustBut10", value)
  End Set
End Property

<DisplayName("Name 10")> _
<Description("Feld: DefCustBut10Name. name of button <caption=Name 10> <fielduse=hidden> <prompt=Name des Buttone> <sort=30>")> _
<Display(Name:="Name 10", Description:="name of button", ShortName:="Name 10", Prompt:="Name des Buttone", Order:=30, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DefCustBut10Name", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property DefCustBut10Name() As String
  Get
    ' Shortened name for slot 10.
    Return GetRowValue(Of String)("DefCustBut10Name")
  End Get
  Set(value As String)
    SetRowValue(Of String)("DefCustBut10Name", value)
  End Set
End Property

<DisplayName("Startnummer Quittung")> _
<Description("Feld: ReceiptNbrStart. start range <caption=Startnummer Quittung> <fielduse=hidden> <prompt=Erste Quittungsnummer> <sort=31>")> _
<Display(Name:="Startnummer Quittung", Description:="start range", ShortName:="Startnummer Quittung", Prompt:="Erste Quittungsnummer", Order:=31, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="ReceiptNbrStart", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property ReceiptNbrStart() As Integer
  Get
    ' Reads as 0 when empty. GetNextReceiptNumber uses it only while ReceiptNbrActual is 0, and a
    ' start value of 0 makes the search begin at 1.
    Return Me.GetRowValue(Of Integer)("ReceiptNbrStart", 0)
  End Get
  Set(value As Integer)
    SetRowValue(Of Integer)("ReceiptNbrStart", value)
  End Set
End Property

<DisplayName("Endnummer Quittung")> _
<Description("Feld: ReceiptNbrEnd. end range <caption=Endnummer Quittung> <fielduse=hidden> <prompt=Letzte Quittungsnummer> <sort=32>")> _
<Display(Name:="Endnummer Quittung", Description:="end range", ShortName:="Endnummer Quittung", Prompt:="Letzte Quittungsnummer", Order:=32, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="ReceiptNbrEnd", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property ReceiptNbrEnd() As Integer
  Get
    ' Stored and exposed only; nothing in this class reads it when choosing the next receipt
    ' number.
    Return Me.GetRowValue(Of Integer)("ReceiptNbrEnd", 0)
  End Get
  Set(value As Integer)
    SetRowValue(Of Integer)("ReceiptNbrEnd", value)
  End Set
End Property

<DisplayName("Aktuelle Quittungsnummer")> _
<Description("Feld: ReceiptNbrActual. actual number <caption=Aktuelle Quittungsnummer> <fielduse=hidden> <prompt=Aktuelle Quittungsnummer> <sort=33>")> _
<Display(Name:="Aktuelle Quittungsnummer", Description:="actual number", ShortName:="Aktuelle Quittungsnummer", Prompt:="Aktuelle Quittungsnummer", Order:=33, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="ReceiptNbrActual", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property ReceiptNbrActual() As Integer
  Get
    ' The value 0 is what makes GetNextReceiptNumber fall back to ReceiptNbrStart; any other value
    ' becomes the first number tested.
    Return Me.GetRowValue(Of Integer)("ReceiptNbrActual", 0)
  End Get
  Set(value As Integer)
    SetRowValue(Of Integer)("ReceiptNbrActual", value)
  End Set
End Property

<DisplayName("Unterschrift des Kunden")> _
<Description("Feld: CustomerSigning. Customersigned <caption=Unterschrift des Kunden> <fielduse=hidden> <prompt=Signiert durch Kunde> <sort=34>")> _
<Display(Name:="Unterschrift des Kunden", Description:="Customersigned", ShortName:="Unterschrift des Kunden", Prompt:="Signiert durch Kunde", Order:=34, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CustomerSigning", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CustomerSigning() As Boolean
  Get
    ' Flag stored with the row; nothing in this class reads it.
    Return Me.GetRowValue(Of Boolean)("CustomerSigning", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("CustomerSigning", value)
  End Set
End Property

<DisplayName("Signierungsgrafik Kunde")> _
<Description("Feld: CustomerSignature. Actual Customersign <caption=Signierungsgrafik Kunde> <fielduse=view> <prompt=Signierungsgrafik Kunde> <sort=35>")> _
<Display(Name:="Signierungsgrafik Kunde", Description:="Actual Customersign", ShortName:="Signierungsgrafik Kunde", Prompt:="Signierungsgrafik Kunde", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CustomerSignature", Usage:=Usage.View, MaxLength:=-1)> _
<Editable(False)> _
<Browsable(True)> _
Public Property CustomerSignature() As Byte()
  Get
    ' Raw signature bytes, shown as view-only; nothing in this class interprets the content.
    Return GetRowValue(Of Byte())("CustomerSignature")
  End Get
  Set(value As Byte())
    SetRowValue(Of Byte())("CustomerSignature", value)
  End Set
End Property

<DisplayName("Firmenunterschrift")> _
<Description("Feld: CompanySigning. Companysigned <caption=Firmenunterschrift> <fielduse=hidden> <prompt=Signiert durch Firma> <sort=36>")> _
<Display(Name:="Firmenunterschrift", Description:="Companysigned", ShortName:="Firmenunterschrift", Prompt:="Signiert durch Firma", Order:=36, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CompanySigning", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CompanySigning() As Boolean
  Get
    ' Flag stored with the row; nothing in this class reads it.
    Return Me.GetRowValue(Of Boolean)("CompanySigning", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("CompanySigning", value)
  End Set
End Property

<DisplayName("Signierungsgrafik Firma")> _
<Description("Feld: CompanySignature. Actual Companysign <caption=Signierungsgrafik Firma> <fielduse=view> <prompt=Signierungsgrafik Firma> <sort=37>")> _
<Display(Name:="Signierungsgrafik Firma", Description:="Actual Companysign", ShortName:="Signierungsgrafik Firma", Prompt:="Signierungsgrafik Firma", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CompanySignature", Usage:=Usage.View, MaxLength:=-1)> _
<Editable(False)> _
<Browsable(True)> _
Public Property CompanySignature() As Byte()
  Get
    ' Raw signature bytes, stored and returned without being interpreted here.
    Return GetRowValue(Of Byte())("CompanySignature")
  End Get
  Set(value As Byte())
    SetRowValue(Of Byte())("CompanySignature", value)
  End Set
End Property

<DisplayName("Quittungsdrucker")> _
<Description("Feld: CDevicePrinterKey. Printer to print the recipe <caption=Quittungsdrucker> <fielduse=hidden> <prompt=Drucker für die Ausgabe der Quittung> <sort=38>")> _
<Display(Name:="Quittungsdrucker", Description:="Printer to print the recipe", ShortName:="Quittungsdrucker", Prompt:="Drucker für die Ausgabe der Quittung", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CDevicePrinterKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property CDevicePrinterKey() As Guid?
  Get
    ' Hidden key to the receipt printer definition.
    Return GetRowValue(Of Guid?)("CDevicePrinterKey")
  End Get
  Set(value As Guid?)
    ' Passes the relation name "CDevicePrinter", matching the cache name of the CDevicePrinter
    ' lookup.
    Me.SetRowValue(Of Guid?)("CDevicePrinterKey", value, "CDevicePrinter")
  End Set
End Property

<DisplayName("Quittungsdrucker")> _
<Description("Feld: CDevicePrinterKey. Printer to print the recipe <caption=Quittungsdrucker> <fielduse=hidden> <prompt=Drucker für die Ausgabe der Quittung> <sort=38>")> _
<Display(Name:="Quittungsdrucker", Description:="Printer to print the recipe", ShortName:="Quittungsdrucker", Prompt:="Drucker für die Ausgabe der Quittung", Order:=38, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CDevicePrinterKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property CDevicePrinter() As DataRowObject
  Get
    ' Same guarded lazy lookup pattern as the other relations, but the printer definitions come
    ' from the invoice manager.
    If GetRelObject(Of DataRowObject)("CDevicePrinter") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.InvoiceManager Is Nothing Then
        Return Nothing
      End If
      ' An unknown or null printer key leaves the cache empty, so the search is repeated on every
      ' read.
      SetRelObject("CDevicePrinter", Manager.Application.InvoiceManager.PrinterDefNames.FindItem("Key", CDevicePrinterKey))
    End If
    Return GetRelObject(Of DataRowObject)("CDevicePrinter")
  End Get
End Property

<DisplayName("auf Quittungsdrucker")> _
<Description("Feld: IsRecipePrinter. rwa printing of recipe to recipe printer <caption=auf Quittungsdrucker> <fielduse=view> <prompt=Ausgabe auf kleinen Quittungsdrucker> <sort=39>")> _
<Display(Name:="auf Quittungsdrucker", Description:="rwa printing of recipe to recipe printer", ShortName:="auf Quittungsdrucker", Prompt:="Ausgabe auf kleinen Quittungsdrucker", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="IsRecipePrinter", Usage:=Usage.View)> _
<Editable(False)> _
<Browsable(True)> _
Public Property IsRecipePrinter() As Boolean
  Get
    ' Defaults to False for an empty column; it is stored alongside the report names below.
    Return Me.GetRowValue(Of Boolean)("IsRecipePrinter", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("IsRecipePrinter", value)
  End Set
End Property

<DisplayName("Quittungsreportname")> _
<Description("Feld: CrystalRecipeReport. Crystal report path & name if not recipeprinter <caption=Quittungsreportname> <fielduse=view> <prompt=Reportname des Quittungsreports> <sort=40>")> _
<Display(Name:="Quittungsreportname", Description:="Crystal report path & name if not recipeprinter", ShortName:="Quittungsreportname", Prompt:="Reportname des Quittungsreports", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CrystalRecipeReport", Usage:=Usage.View, MaxLength:=150)> _
<Editable(False)> _
<Browsable(True)> _
Public Property CrystalRecipeReport() As String
  Get
    ' Report path and name stored as text with at most 150 characters; it is not checked for
    ' existence here.
    Return GetRowValue(Of String)("CrystalRecipeReport")
  End Get
  Set(value As String)
    SetRowValue(Of String)("CrystalRecipeReport", value)
  End Set
End Property

<DisplayName("Journalreport")> _
<Description("Feld: CrystalJournalReport. Crystal report path & name for cash journal <caption=Journalreport> <fielduse=view> <prompt=Reportname des Kassenjournals> <sort=41>")> _
<Display(Name:="Journalreport", Description:="Crystal report path & name for cash journal", ShortName:="Journalreport", Prompt:="Reportname des Kassenjournals", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CrystalJournalReport", Usage:=Usage.View, MaxLength:=150)> _
<Editable(False)> _
<Browsable(True)> _
Public Property CrystalJournalReport() As String
  Get
    ' Journal report path, with the same 150-character limit and no checking in this class.
    Return GetRowValue(Of String)("CrystalJournalReport")
  End Get
  Set(value As String)
    SetRowValue(Of String)("CrystalJournalReport", value)
  End Set
End Property

<DisplayName("Initialkontostand")> _
<Description("Feld: CashBalanceInit. Inital cash balance <caption=Initialkontostand> <fielduse=hidden> <promp=Kontostand bei Start der Kasse> <sort=42>")> _
<Display(Name:="Initialkontostand", Description:="Inital cash balance", ShortName:="Initialkontostand", Order:=42, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceInit", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceInit() As Single
  Get
    ' Balances are stored as Single, unlike CashMinAmt, which is Decimal. A "CashBalanceInit"
    ' notification copies this value into CashBalanceActual and stamps CashBalanceInitDate.
    Return Me.GetRowValue(Of Single)("CashBalanceInit", 0.0F)
  End Get
  Set(value As Single)
    SetRowValue(Of Single)("CashBalanceInit", value)
  End Set
End Property

<DisplayName("Initialkontostandsdatum")> _
<Description("Feld: CashBalanceInitDate. Inital cash balance date <caption=Initialkontostandsdatum> <fielduse=hidden> <promp=Datum des Kontostandes bei Start der Kasse> <sort=43>")> _
<Display(Name:="Initialkontostandsdatum", Description:="Inital cash balance date", ShortName:="Initialkontostandsdatum", Order:=43, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceInitDate", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceInitDate() As Date?
  Get
    ' Set to Date.Now whenever a "CashBalanceInit" change is processed, so it records when the
    ' balance was entered rather than when the row was saved.
    Return GetRowValue(Of Date?)("CashBalanceInitDate")
  End Get
  Set(value As Date?)
    SetRowValue(Of Date?)("CashBalanceInitDate", value)
  End Set
End Property

<DisplayName("Letzer Kassenabschluss")> _
<Description("Feld: CashBalanceLast. cash balance after last cash drop <caption=Letzer Kassenabschluss> <fielduse=hidden> <promp=Kontostand nach letztem Kassenabschluss> <sort=44>")> _
<Display(Name:="Letzer Kassenabschluss", Description:="cash balance after last cash drop", ShortName:="Letzer Kassenabschluss", Order:=44, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceLast", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceLast() As Single
  Get
    ' Balance after the last cash drop; nothing in this class writes it.
    Return Me.GetRowValue(Of Single)("CashBalanceLast", 0.0F)
  End Get
  Set(value As Single)
    SetRowValue(Of Single)("CashBalanceLast", value)
  End Set
End Property

<DisplayName("Letzsr Kassenabschlussdatum")> _
<Description("Feld: CashBalanceLastDate. date of cash balance after last cash drop <caption=Letzsr Kassenabschlussdatum> <fielduse=hidden> <promp=atum des Kontostandes nach letztem Kassenabschluss> <sort=45>")> _
<Display(Name:="Letzsr Kassenabschlussdatum", Description:="date of cash balance after last cash drop", ShortName:="Letzsr Kassenabschlussdatum", Order:=45, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceLastDate", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceLastDate() As Date?
  Get
    ' Date belonging to CashBalanceLast; it is not maintained by this class.
    Return GetRowValue(Of Date?)("CashBalanceLastDate")
  End Get
  Set(value As Date?)
    SetRowValue(Of Date?)("CashBalanceLastDate", value)
  End Set
End Property

<DisplayName("Aktuelles Kkontostandsdatum")> _
<Description("Feld: CashBalanceActualDate. actual cash balance date <caption=Aktuelles Kkontostandsdatum> <fielduse=hidden> <promp=Datum des aktuellen Kontostandes> <sort=46>")> _
<Display(Name:="Aktuelles Kkontostandsdatum", Description:="actual cash balance date", ShortName:="Aktuelles Kkontostandsdatum", Order:=46, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceActualDate", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceActualDate() As Date?
  Get
    ' Nothing here updates this date, including when CashBalanceInit overwrites CashBalanceActual.
    Return GetRowValue(Of Date?)("CashBalanceActualDate")
  End Get
  Set(value As Date?)
    SetRowValue(Of Date?)("CashBalanceActualDate", value)
  End Set
End Property

<DisplayName("aktueller Kassenstand")> _
<Description("Feld: CashBalanceActual. actual cash balance <caption=aktueller Kassenstand> <fielduse=hidden> <promp=Aktueller Kassenbestand> <sort=47>")> _
<Display(Name:="aktueller Kassenstand", Description:="actual cash balance", ShortName:="aktueller Kassenstand", Order:=47, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashBalanceActual", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashBalanceActual() As Single
  Get
    ' Overwritten with CashBalanceInit each time a "CashBalanceInit" change is processed in
    ' OnPropertyChanged.
    Return Me.GetRowValue(Of Single)("CashBalanceActual", 0.0F)
  End Get
  Set(value As Single)
    SetRowValue(Of Single)("CashBalanceActual", value)
  End Set
End Property

<DisplayName("Vorschau Neu")> _
<Description("Feld: PreviewNew. crystal preview by new receipe <caption=Vorschau Neu> <fielduse=hidden> <promp=Vorschau bei neuer Quittung> <sort=48>")> _
<Display(Name:="Vorschau Neu", Description:="crystal preview by new receipe", ShortName:="Vorschau Neu", Order:=48, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="PreviewNew", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property PreviewNew() As Boolean
  Get
    ' Preview flag for new receipts, stored and returned as it is.
    Return Me.GetRowValue(Of Boolean)("PreviewNew", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("PreviewNew", value)
  End Set
End Property

<DisplayName("Vorschau Bestehende")> _
<Description("Feld: PreviewExisting. crystal preview by old receipe <caption=Vorschau Bestehende> <fielduse=hidden> <promp=Vorschau bei bestehender Quittung> <sort=49>")> _
<Display(Name:="Vorschau Bestehende", Description:="crystal preview by old receipe", ShortName:="Vorschau Bestehende", Order:=49, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="PreviewExisting", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property PreviewExisting() As Boolean
  Get
    ' Preview flag for existing receipts; it defaults to False like the other flags.
    Return Me.GetRowValue(Of Boolean)("PreviewExisting", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("PreviewExisting", value)
  End Set
End Property

<DisplayName("Fakturaparameter")> _
<Description("Feld: DocParamKey. doc param for possible invocing <caption=Fakturaparameter> <fielduse=hidden> <promp=Anzuwendender Fakturaparameter> <sort=50>")> _
<Display(Name:="Fakturaparameter", Description:="doc param for possible invocing", ShortName:="Fakturaparameter", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property DocParamKey() As Guid?
  Get
    ' Hidden key to the document parameter set.
    Return GetRowValue(Of Guid?)("DocParamKey")
  End Get
  Set(value As Guid?)
    ' Passes the relation name "DocParam", matching the cache name of the DocParam lookup.
    Me.SetRowValue(Of Guid?)("DocParamKey", value, "DocParam")
  End Set
End Property

<DisplayName("Fakturaparameter")> _
<Description("Feld: DocParamKey. doc param for possible invocing <caption=Fakturaparameter> <fielduse=hidden> <promp=Anzuwendender Fakturaparameter> <sort=50>")> _
<Display(Name:="Fakturaparameter", Description:="doc param for possible invocing", ShortName:="Fakturaparameter", Order:=50, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="DocParamKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDocParams", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property DocParam() As DataRowObject
  Get
    ' Document parameters come from the invoice manager, the same manager that supplies the
    ' printer definitions.
    If GetRelObject(Of DataRowObject)("DocParam") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.InvoiceManager Is Nothing Then
        Return Nothing
      End If
      ' Looks the parameter row up by "Key"; a miss is not cached, so the search runs again on the
      ' next read.
      SetRelObject("DocParam", Manager.Application.InvoiceManager.DocParams.FindItem("Key", DocParamKey))
    End If
    Return GetRelObject(Of DataRowObject)("DocParam")
  End Get
End Property

<DisplayName("Quittungsbemerkungen 1")> _
<Description("Feld: ReceiptNote1. Notes on recipe printind <caption=Quittungsbemerkungen 1> <fielduse=hidden> <prompt=Bermerkungsaufdruck auf Quittung> <sort=51>")> _
<Display(Name:="Quittungsbemerkungen 1", Description:="Notes on recipe printind", ShortName:="Quittungsbemerkungen 1", Prompt:="Bermerkungsaufdruck auf Quittung", Order:=51, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="ReceiptNote1", Usage:=Usage.Hidden, MaxLength:=2000, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property ReceiptNote1() As String
  Get
    ' Receipt note text of up to 2000 characters according to the metadata.
    Return GetRowValue(Of String)("ReceiptNote1")
  End Get
  Set(value As String)
    SetRowValue(Of String)("ReceiptNote1", value)
  End Set
End Property

<DisplayName("Quittungsbemerkungen 2")> _
<Description("Feld: ReceiptNote2. Notes on recipe printind <caption=Quittungsbemerkungen 2> <fielduse=hidden> <prompt=Bermerkungsaufdruck auf Quittung> <sort=52>")> _
<Display(Name:="Quittungsbemerkungen 2", Description:="Notes on recipe printind", ShortName:="Quittungsbemerkungen 2", Prompt:="Bermerkungsaufdruck auf Quittung", Order:=52, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="ReceiptNote2", Usage:=Usage.Hidden, MaxLength:=2000, NoSearch:=True, NoFilter:=True)> _
<Editable(True)> _
<Browsable(True)> _
Public Property ReceiptNote2() As String
  Get
    ' Second receipt note, with the same 2000-character limit.
    Return GetRowValue(Of String)("ReceiptNote2")
  End Get
  Set(value As String)
    SetRowValue(Of String)("ReceiptNote2", value)
  End Set
End Property

<DisplayName("Kassenminimalbetrag")> _
<Description("Feld: MinAmtRequired. Falg if cash min amount is enabled <caption=Kassenminimalbetrag> <fielduse=edit> <prompt=Minimalbetrag vVerrechnung> <sort=53>")> _
<Display(Name:="Kassenminimalbetrag", Description:="Falg if cash min amount is enabled", ShortName:="Kassenminimalbetrag", Prompt:="Minimalbetrag vVerrechnung", Order:=53, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="MinAmtRequired", Usage:=Usage.Edit)> _
<Editable(True)> _
<Browsable(True)> _
Public Property MinAmtRequired() As Boolean
  Get
    ' Stored flag only; CashMinAmt is returned whether or not this flag is set.
    Return Me.GetRowValue(Of Boolean)("MinAmtRequired", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("MinAmtRequired", value)
  End Set
End Property

<DisplayName("Minimalbetrag")> _
<Description("Feld: CashMinAmt. Minimal amount to be charged <caption=Minimalbetrag> <fielduse=edit> <prompt=Minimalbetrag gefordert> <sort=54>")> _
<Display(Name:="Minimalbetrag", Description:="Minimal amount to be charged", ShortName:="Minimalbetrag", Prompt:="Minimalbetrag gefordert", Order:=54, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashMinAmt", Usage:=Usage.Edit, MaxLength:=19)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashMinAmt() As Decimal
  Get
    ' Decimal with a Decimal.Zero fallback, so an empty column reads as 0 rather than Nothing.
    Return Me.GetRowValue(Of Decimal)("CashMinAmt", Decimal.Zero)
  End Get
  Set(value As Decimal)
    SetRowValue(Of Decimal)("CashMinAmt", value)
  End Set
End Property

<DisplayName("Minimalbetragstext")> _
<Description("Feld: CashMinAmtText. Text for min amount <caption=Minimalbetragstext> <fielduse=edit> <prompt=Text für Minimalbetrag> <sort=55>")> _
<Display(Name:="Minimalbetragstext", Description:="Text for min amount", ShortName:="Minimalbetragstext", Prompt:="Text für Minimalbetrag", Order:=55, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashMinAmtText", Usage:=Usage.Edit, MaxLength:=50)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashMinAmtText() As String
  Get
    ' Text for the minimum amount, with at most 50 characters.
    Return GetRowValue(Of String)("CashMinAmtText")
  End Get
  Set(value As String)
    SetRowValue(Of String)("CashMinAmtText", value)
  End Set
End Property

<DisplayName("MwSt. Satz")> _
<Description("Feld: CashMinVatKey. VAT for min amount <caption=MwSt. Satz> <fielduse=edit> <prompt=Mehrwertsteuer Ansatz> <sort=56>")> _
<Display(Name:="MwSt. Satz", Description:="VAT for min amount", ShortName:="MwSt. Satz", Prompt:="Mehrwertsteuer Ansatz", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
<EntityMemberMetadata(FieldName:="CashMinVatKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")> _
<Editable(False)> _
<Browsable(False)> _
Public Property CashMinVatKey() As Guid?
  Get
    ' The Tax1 setter writes this key, using Guid.Empty when the value given is not a Tax.
    Return GetRowValue(Of Guid?)("CashMinVatKey")
  End Get
  Set(value As Guid?)
    ' Passes the relation name "CashMinVat". This is also the property name whose change case in
    ' OnPropertyChanged re-raises "Tax1" for the VAT conversion view.
    Me.SetRowValue(Of Guid?)("CashMinVatKey", value, "CashMinVat")
  End Set
End Property

<DisplayName("MwSt. Satz")> _
<Description("Feld: CashMinVatKey. VAT for min amount <caption=MwSt. Satz> <fielduse=edit> <prompt=Mehrwertsteuer Ansatz> <sort=56>")> _
<Display(Name:="MwSt. Satz", Description:="VAT for min amount", ShortName:="MwSt. Satz", Prompt:="Mehrwertsteuer Ansatz", Order:=56, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashMinVatKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property CashMinVat() As DataRowObject
  Get
    ' Same guarded lazy lookup pattern, searching the financial manager's tax list; Tax1 returns
    ' this row.
    If GetRelObject(Of DataRowObject)("CashMinVat") Is Nothing Then
      If Manager Is Nothing Then
        Return Nothing
      End If
      If Manager.Application Is Nothing Then
        Return Nothing
      End If
      If Manager.Application.FinancialManager Is Nothing Then
        Return Nothing
      End If
      ' A Guid.Empty key written by Tax1 finds nothing here, so both this property and Tax1 then
      ' return Nothing.
      SetRelObject("CashMinVat", Manager.Application.FinancialManager.Taxes.FindItem("Key", CashMinVatKey))
    End If
    Return GetRelObject(Of DataRowObject)("CashMinVat")
  End Get
End Property

<DisplayName("EC Karte")> _
<Description("Feld: CashPayOption1. True if EC Card is available <caption=EC Karte> <fielduse=edit> <prompt=EC Karte verfügbar> <sort=57>")> _
<Display(Name:="EC Karte", Description:="True if EC Card is available", ShortName:="EC Karte", Prompt:="EC Karte verfügbar", Order:=57, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashPayOption1", Usage:=Usage.Edit)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashPayOption1() As Boolean
  Get
    ' Payment option flag that defaults to False.
    Return Me.GetRowValue(Of Boolean)("CashPayOption1", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("CashPayOption1", value)
  End Set
End Property

<DisplayName("TWINT")> _
<Description("Feld: CashPayOption2. True if TWINT is available <caption=TWINT> <fielduse=edit> <prompt=TWINT verfügbar> <sort=58>")> _
<Display(Name:="TWINT", Description:="True if TWINT is available", ShortName:="TWINT", Prompt:="TWINT verfügbar", Order:=58, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="CashPayOption2", Usage:=Usage.Edit)> _
<Editable(True)> _
<Browsable(True)> _
Public Property CashPayOption2() As Boolean
  Get
    ' Second payment option flag, stored and returned as it is.
    Return Me.GetRowValue(Of Boolean)("CashPayOption2", False)
  End Get
  Set(value As Boolean)
    SetRowValue(Of Boolean)("CashPayOption2", value)
  End Set
End Property

<DisplayName("Speicherungsdatum")> _
<Description("Feld: DateEdited. Date savedr <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=60>")> _
<Display(Name:="Speicherungsdatum", Description:="Date savedr", ShortName:="Speicherungsdatum", Order:=60, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property DateEdited() As Date
  Get
    ' Read-only here. The fallback of 1 January 1900 at midnight is returned when the column holds
    ' no value.
    Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
  End Get
End Property

<DisplayName("Benutzer")> _
<Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=61>")> _
<Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", Order:=61, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)> _
<Editable(True)> _
<Browsable(True)> _
Public ReadOnly Property UserEdited() As String
  Get
    ' Read-only here; "sys" is returned when no user name is stored.
    Return Me.GetRowValue(Of String)("UserEdited", "sys")
  End Get
End Property

<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)> _
<Browsable(False)> _
<[ReadOnly](True)> _
Public ReadOnly Property CashDeskManager() As CashDeskManager
  Get
    ' Obsolete alias that returns exactly the same object as Manager.
    Return Manager
  End Get
End Property

<Browsable(True)> _
<[ReadOnly](True)> _
Public ReadOnly Property Myself() As CashDevice
  Get
    ' Exposes the row object itself as a property, so binding code can reach the whole device
    ' through a property path.
    Return Me
  End Get
End Property

#End Region

End Class
