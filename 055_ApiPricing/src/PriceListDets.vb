' Keeps the detail rows of price lists as a table collection owned by a PricingManager. It is
' either scoped to one PriceList, through a server filter on PriceListKey plus a stored parent
' object, or loaded with any filter or source list. Inserting a row stamps default validity dates
' and, when a parent is known, the parent key. Both the collection and the row then listen to the
' row's price list. Every constructor wires FilledOriginalList so rows present after a fill get
' the same listeners, and a PListTypeKey change on a price list is re-raised as PLType on the
' collection.
Imports Gallanix.Dal
Imports System.ComponentModel.DataAnnotations
Imports Api.Common

<System.ComponentModel.DisplayName("Preislistendetails")>
<System.ComponentModel.Description("Tabelle: " & "tblPriceListDet" & ". " &
                                   "table for pricelists of various pricelist types " &
                                   "siôme field will be only used by single pricelisttype. otherones can be used by sevral types")>
<Ixtelix.Data.GridEditable(False)>
<Ixtelix.Data.EntityClassMetadata(
 TableName:="tblPriceListDet",
 DataTableName:="PriceListDet",
 ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
 FilteringOnServer:=True,
 DefaultSort:="Part, ObjectItem, WasteType, ObjectType"
 )>
Public Class PriceListDets
   Inherits Gallanix.Dal.Table(Of PriceListDet, PricingManager)

#Region " PriceList-Related-Things "

   Friend Sub New(manager As PricingManager,
      priceList As PriceList)
      MyBase.New(manager,
                 Nothing,
                 "([PriceListKey] = '" & priceList.Key.ToString() & "')",
                 "Part, ObjectItem, WasteType, ObjectType")
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
      ' Stores the parent under the name the PriceList property reads back. InsertItemCore and
      ' PLType depend on it, and the other constructors here don't call SetParentObj.
      MyBase.SetParentObj("PriceList", priceList)
   End Sub

   Friend ReadOnly Property PriceList As PriceList
      Get
         Return MyBase.GetParentObj(Of PriceList)("PriceList")
      End Get
   End Property

#End Region

   ''' <summary>
   ''' No parent is stored here. The fill handler is still wired, but it only acts when a parent
   ''' price list exists.
   ''' </summary>
   Friend Sub New(manager As PricingManager)
      MyBase.New(manager)
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub
   Friend Sub New(manager As PricingManager, noLoadData As Boolean)
      MyBase.New(manager, noLoadData)
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub
   Friend Sub New(manager As PricingManager,
                  filterExpression As String,
                  sort As String)
      MyBase.New(manager, Nothing, filterExpression, sort)
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub
   Friend Sub New(manager As PricingManager,
                  filterExpression As String)
      ' Same as the filter-and-sort overload, using the default column sort.
      MyBase.New(manager, Nothing, filterExpression, "Part, ObjectItem, WasteType, ObjectType")
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub
   Friend Sub New(manager As PricingManager,
                  getList As System.Func(Of IEnumerable(Of PriceListDet)),
                  sort As String,
                  sourceList As PriceListDets)
      ' Builds the table from a delegate and another PriceListDets as source list. The overload
      ' below supplies the default sort.
      MyBase.New(manager, getList, sort, sourceList)
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub
   Friend Sub New(manager As PricingManager,
                  getList As System.Func(Of IEnumerable(Of PriceListDet)),
                  sourceList As PriceListDets)
      MyBase.New(manager, getList, "Part, ObjectItem, WasteType, ObjectType", sourceList)
      AddHandler MyBase.FilledOriginalList, AddressOf Me.PriceListDets_FilledOriginalList
   End Sub

   <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
             "Please use the ""Manager"" property from now on!", False)>
   <ComponentModel.Browsable(False)>
   <ComponentModel.ReadOnly(True)>
   Public ReadOnly Property PricingManager As PricingManager
      Get
         ' Kept for callers of the old name and returns the same object as Manager.
         Return Me.Manager
      End Get
   End Property

   ''' <summary>
   ''' Holt das passende item per PK aus der Liste
   ''' </summary>
   Public Function ItemByPk(key As System.Guid) As PriceListDet
      ' An empty list returns Nothing at once. Otherwise a linear scan returns the first row whose
      ' Key equals key, or Nothing if none does.
      If Me.Count <= 0 Then Return Nothing
      Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
   End Function

   Protected Overrides Sub InsertItemCore(index As Integer, item As PriceListDet)
      ' When the collection is scoped, this forces the row onto the parent price list and
      ' overwrites any key the caller set. A null item passes through unchanged.
      If Not item Is Nothing AndAlso Not Me.PriceList Is Nothing Then
         item.PriceListKey = Me.PriceList.Key
      End If
      MyBase.InsertItemCore(index, item)
   End Sub

   ''' <summary>
   ''' stellt den szpe anch Preislistent dar
   ''' </summary>
   Public ReadOnly Property PLType As Api.Pricing.PLType
      Get
         ' An unscoped collection reports None instead of reading from a missing parent.
         If Me.PriceList Is Nothing Then Return Api.Pricing.PLType.None
         Return Me.PriceList.PLType
      End Get
   End Property

   Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As PriceListDet)
      ' ValidFrom is set to midnight on the first of January of the current year, parsed by CDate
      ' from the built string "<year>-1-1". It overwrites any value the caller set.
      item.ValidFrom = CDate(Date.Now.Year & "-1-1")
      ' ValidTo is the first of January 2100 minus one day, so the last day of 2099.
      item.ValidTo = CDate(CType(2100, String) & "-1-1").AddDays(-1)
      MyBase.InsertItem(index, item)
      ' Subscribed after the base insert. item.PriceList is dereferenced, so it must resolve to an
      ' object by then.
      AddHandler item.PriceList.PropertyChanged, AddressOf Me.PList_PropertyChanged
      AddHandler item.PriceList.PropertyChanged, AddressOf item.PList_PropertyChanged
   End Sub

   'wir benötigen dies, da hier gewisse Änderungen an der PriceListDetail im Ctor der Coll getätigt werden und so überwacht werden müssen
   Private Sub PList_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs)
      ' Only PListTypeKey matters, because the PLType getter reads the parent price list's type.
      ' Other property names are ignored.
      Select Case e.PropertyName
         Case "PListTypeKey"
            MyBase.OnPropertyChanged("PLType")
      End Select
   End Sub

   Private Sub PriceListDets_FilledOriginalList(sender As Object, e As EventArgs)
      ' Removing before adding keeps repeated fills from stacking duplicate subscriptions, and
      ' RemoveHandler on a handler that isn't attached does nothing. Rows present after a fill
      ' therefore carry exactly one of each listener.
      If Not Me.PriceList Is Nothing Then
         For Each pld In Me
            RemoveHandler pld.PriceList.PropertyChanged, AddressOf Me.PList_PropertyChanged
            RemoveHandler pld.PriceList.PropertyChanged, AddressOf pld.PList_PropertyChanged
            AddHandler pld.PriceList.PropertyChanged, AddressOf Me.PList_PropertyChanged
            AddHandler pld.PriceList.PropertyChanged, AddressOf pld.PList_PropertyChanged
         Next
      End If
   End Sub

   ''' <summary>
   ''' Lets other types in the assembly raise this collection's change notification, which is
   ''' otherwise protected.
   ''' </summary>
   Friend Sub CallOnPropertyChanged(propertyName As String)
      MyBase.OnPropertyChanged(propertyName)
   End Sub

End Class
