Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblWasteData. The weighings; the parent-bound constructors limit the list to one
''' waste type or one container.
''' </summary>
<DisplayName("Abfalldaten")>
<Description("Tabelle: tblWasteData. Table to keep wastedata from Balance")>
<EntityClassMetadata(TableName:="tblWasteData", DataTableName:="WasteData", ConflictOption:=Data.ConflictOption.OverwriteChanges,
                     DefaultSort:="[Date] DESC, [Time] DESC", FilteringOnServer:=True)>
<GridEditable(True)>
Public Class WasteDatas
  Inherits Table(Of WasteData, BalanceManager)

  ''' <summary>
  ''' No filter and no sort of its own; BalanceManager.WasteDatas builds its cached list, deleted
  ''' weighings included, this way.
  ''' </summary>
  Public Sub New(manager As BalanceManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' noLoadData goes to the base table unchanged.
  ''' </summary>
  Public Sub New(manager As BalanceManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' The base gets Nothing as its second argument; GetWasteDatas, for example, passes a [Date]
  ''' range filter with the sort "[Date], [Time]".
  ''' </summary>
  Public Sub New(manager As BalanceManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Public Sub New(manager As BalanceManager, parentWasteType As WasteType)
    ' Single quotes in the waste code are doubled so the code stays inside the quoted literal: a
    ' code A'B gives ([WasteTypeKey] = 'A''B'). WasteTypeKey is compared with WasteCode, and a
    ' Nothing parent throws here.
    MyBase.New(manager, Nothing, "([WasteTypeKey] = '" & Replace(parentWasteType.WasteCode, "'", "''") & "')", "")
    SetParentObj("WasteType", parentWasteType)
  End Sub

  ''' <summary>The weighings of one container (ObjectItem).</summary>
  Public Sub New(manager As BalanceManager, objectItemKey As Guid)
    ' A Guid's text holds only hex digits and hyphens, so no quote doubling is needed; unlike the
    ' waste type constructor, no parent object is set.
    MyBase.New(manager, Nothing, "([ObjectItemKey] = '" & objectItemKey.ToString & "')", "")
  End Sub

End Class
