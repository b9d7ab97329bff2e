Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: tblPriceList. Collection of price lists, all of them (PricingManager.PriceLists), the
''' ones of one type (PriceListType.PriceLists) or a chosen set (InvoiceManager).
''' </summary>
<DisplayName("Preislisten")>
<Description("Tabelle: tblPriceList. table for pricelists of various pricelist types some field will be only used by single pricelisttype. other ones can be used by sevral types")>
<EntityClassMetadataAttribute(TableName:="tblPriceList", DataTableName:="PriceList", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="PListName")>
<GridEditableAttribute(False)>
Public Class PriceLists
  Inherits Table(Of PriceList, PricingManager)

  Friend Sub New(manager As PricingManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As PricingManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As PricingManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As PricingManager, getList As Func(Of IEnumerable(Of PriceList)), sort As String, sourceList As PriceLists)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  ''' <summary>
  ''' The given price lists, kept as a fixed list beside the manager's PriceLists.
  ''' </summary>
  Public Sub New(manager As PricingManager, filteredList As IEnumerable(Of PriceList))
    MyBase.New(manager, filteredList, "PListName", manager.PriceLists)
  End Sub

  ''' <summary>
  ''' The price lists of one type; a list added here gets that type.
  ''' </summary>
  Friend Sub New(manager As PricingManager, priceListType As PriceListType)
    MyBase.New(manager, Nothing, "([PListTypeKey] = '" & priceListType.Key.ToString & "')", "PListName")
    SetParentObj("PListType", priceListType)
  End Sub

  Friend ReadOnly Property PListType As PriceListType
    Get
      Return GetParentObj(Of PriceListType)("PListType")
    End Get
  End Property

  Protected Overrides Sub InsertItemCore(index As Integer, item As PriceList)
    If item IsNot Nothing AndAlso PListType IsNot Nothing Then item.PListTypeKey = PListType.Key
    MyBase.InsertItemCore(index, item)
  End Sub

End Class
