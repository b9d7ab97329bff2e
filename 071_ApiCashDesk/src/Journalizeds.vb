' Holds the journalization records of table tblJournalized, either all records or, through the
' device constructor, only those of one cash device. The device constructor filters on
' CashDeviceKey and stores the device as the parent object. InsertItemCore reads that parent back
' and stamps each inserted record with the device key. The lookups below scan only the records
' this collection currently holds.
Imports System.ComponentModel
Imports Api.Financial
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Journalisierungsdaten")>
<Description("Tabelle: tblJournalized. Table of the record with the journalization infos")>
<GridEditable(True)>
<EntityClassMetadata( _
    TableName:="tblJournalized", _
    DataTableName:="Journalized", _
    ConflictOption:=ConflictOption.OverwriteChanges, _
    FilteringOnServer:=True)>
Public Class Journalizeds
  Inherits Table(Of Journalized, CashDeskManager)
  '------------------------------------------------
  Public Function ExistsJournalizedNbr(nbr As Integer) As Boolean
    ' True when at least one held record carries the number. Duplicate numbers still give True,
    ' since only a non-zero count is tested.
    Return Me.Where(Function(itm) itm.JournalNumber = nbr).Count <> 0
  End Function
  '--------------------------------------------
  Friend Sub New(manager As CashDeskManager)
    MyBase.New(manager)
  End Sub
  Friend Sub New(manager As CashDeskManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  Friend Sub New(manager As CashDeskManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  Friend Sub New(manager As CashDeskManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub
  Friend Sub New(manager As CashDeskManager, getList As Func(Of IEnumerable(Of Journalized)), sort As String, sourceList As Journalizeds)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub
  Friend Sub New(manager As CashDeskManager, getList As Func(Of IEnumerable(Of Journalized)), sourceList As Journalizeds)
    MyBase.New(manager, getList, "", sourceList)
  End Sub
  '-------------------------------------------------------
  Friend Sub New(manager As CashDeskManager, cashDevice As CashDevice)
    ' The filter is built by concatenating the Guid text, which contains only hex digits and
    ' hyphens, so the quotes stay balanced. A cashDevice of Nothing fails here with a
    ' NullReferenceException.
    MyBase.New(manager, Nothing, "([CashDeviceKey] = '" & cashDevice.Key.ToString & "')", "")
    ' The name "CashDevice" must match the one the CashDevice property reads, or InsertItemCore
    ' cannot find the device.
    Me.SetParentObj("CashDevice", cashDevice)
  End Sub
  '----------------------------------------------------------
  Friend ReadOnly Property CashDevice As CashDevice
    Get
      Return MyBase.GetParentObj(Of CashDevice)("CashDevice")
    End Get
  End Property
  '-------------------------------------------------------------
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf _
            & "Please use the ""Manager"" property from now on!")>
  <Browsable(False)> <[ReadOnly](True)>
  Public ReadOnly Property CashDeskManager As CashDeskManager
    Get
      Return MyBase.Manager
    End Get
  End Property
  '-----------------------------------------------------------
  Public Function ItemByPk(key As Guid) As Journalized
    ' An empty collection returns Nothing at once. Otherwise the first item whose Key equals the
    ' argument is returned, or Nothing when none matches.
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function
  '--------------------------------------------------------------------------
  Public Function ItemByUk(journalNumber As Integer) As Journalized
    ' The journal number is treated as a unique key. If duplicates exist, the first one in
    ' enumeration order wins.
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.JournalNumber, journalNumber)).FirstOrDefault)
  End Function
  '---------------------------------------------------------------------------------------------------
  Protected Overrides Sub InsertItemCore(index As Integer, item As Journalized)
    ' Only a device-scoped list overwrites the key; any other list keeps the item's own
    ' CashDeviceKey. The key is set before the base insert, so the item is already stamped when it
    ' is stored.
    If item IsNot Nothing AndAlso Me.CashDevice IsNot Nothing Then
      item.CashDeviceKey = Me.CashDevice.Key
    End If
    MyBase.InsertItemCore(index, item)
  End Sub
  '-----------------------------------------
End Class
'#####################################################################################################################
