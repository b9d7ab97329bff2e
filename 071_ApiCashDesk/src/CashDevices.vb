Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The cash devices (cash registers) of the cash desk, and the one assigned to this PC.
''' </summary>
<DisplayName("Kassendefinition")>
<Description("Tabelle: tblCashDevice. Definition table for cash devices")>
<GridEditable(False)>
<EntityClassMetadata(
    TableName:="tblCashDevice",
    DataTableName:="CashDevice",
    ConflictOption:=ConflictOption.OverwriteChanges,
    FilteringOnServer:=True)>
Public Class CashDevices
  Inherits Table(Of CashDevice, CashDeskManager)

  Friend Sub New(manager As CashDeskManager)
    MyBase.New(manager)
  End Sub
  Friend Sub New(manager As CashDeskManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  Friend Sub New(manager As CashDeskManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  ''' <summary>
  ''' The device whose UsedOnDevice is this PC's name; Nothing when none is assigned to it.
  ''' </summary>
  Public Function FindOnCurrentPC() As CashDevice
    Return Me.FirstOrDefault(Function(dev) String.Equals(dev.UsedOnDevice, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
  End Function

  ''' <summary>
  ''' True when the PC name stands on more than one device of this list: the device being checked
  ''' is one of them. A blank name is no PC.
  ''' </summary>
  Public Function ExistsUsedOnDevice(usedOnDevice As String) As Boolean
    If String.IsNullOrWhiteSpace(usedOnDevice) Then Return False
    Return Me.Where(Function(dev) String.Equals(dev.UsedOnDevice, usedOnDevice, StringComparison.OrdinalIgnoreCase)).Count > 1
  End Function
End Class
