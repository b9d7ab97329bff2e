' Extends the DocParam data row with the settings for two container charges, a docking fee and a
' waste fee, each held as columns of the underlying row. Boolean switches and Guid keys read and
' write the row directly through GetRowValue and SetRowValue. Each key points at a price list, a
' unit of measure or an account. Most keys have a read-only partner property that turns the key
' into the referenced row. That partner searches the matching collection reached through
' Manager.Application, then keeps the result in the relation store under a fixed name. Resolution
' only works once the object has a Manager whose Application exposes the needed sub-manager;
' before that, the partners return Nothing.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.Address
Imports Api.Balance
Imports Api.Common
Imports Api.ContainersCleaning
Imports Api.Financial
Imports Api.Parts
Imports Api.Pricing
Imports Ixtelix.Data
Imports Api.Base

Partial Public Class DocParam
  Inherits DataRowObject(Of InvoiceManager)
  Implements IVatConvertion



#Region "Andockgebühr"
  ''' <summary>
  ''' <para Name="Feld">DockFeeByObject</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Andockgebühr bei Grösse</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Andockgebühr aufgrund Conatainergrösse</para>
  ''' <para Name="sort">40</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Andockgebühr bei Grösse")>
  <System.ComponentModel.Description("Feld: DockFeeByObject. <caption=Andockgebühr bei Grösse> <fielduse=edit> <prompt=Andockgebühr aufgrund Conatainergrösse> <sort=40>")>
  <Display(Name:="Andockgebühr bei Grösse", ShortName:="Andockgebühr bei Grösse", Prompt:="Andockgebühr aufgrund Conatainergrösse", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeByObject", Usage:=Usage.Edit)>
  Public Property DockFeeByObject As Boolean
    Get
      ' The second argument is the fallback value, so a row whose DockFeeByObject column holds no
      ' value reads as False (charge by size switched off) rather than as Nothing.
      Return GetRowValue("DockFeeByObject", False)
    End Get
    Set(value As Boolean)
      ' Writes the flag straight into the row column; no relation name is passed because this flag
      ' has no resolved companion object to keep in step.
      SetRowValue("DockFeeByObject", value)
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeeByWheight</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Andockgebühr bei Gewicht</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Andockgebühr aufgrund des Gewichtes</para>
  ''' <para Name="sort">41</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Andockgebühr bei Gewicht")>
  <System.ComponentModel.Description("Feld: DockFeeByWheight. <caption=Andockgebühr bei Gewicht> <fielduse=edit> <prompt=Andockgebühr aufgrund des Gewichtes> <sort=41>")>
  <Display(Name:="Andockgebühr bei Gewicht", ShortName:="Andockgebühr bei Gewicht", Prompt:="Andockgebühr aufgrund des Gewichtes", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeByWheight", Usage:=Usage.Edit)>
  Public Property DockFeeByWheight As Boolean
    Get
      ' The column string keeps the spelling "DockFeeByWheight", matching the FieldName in the
      ' metadata attribute; the property may be renamed, but this string must stay as the column
      ' is spelled or reads fall back to False.
      Return GetRowValue("DockFeeByWheight", False)
    End Get
    Set(value As Boolean)
      ' This setter neither checks nor clears DockFeeByObject, so both the size-based and the
      ' weight-based switch can be True on the same row at once.
      SetRowValue("DockFeeByWheight", value)
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeePriceListKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Preisparameter Andockgebühren</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Preisliste der Andockgebühren</para>
  ''' <para Name="sort">42</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Preisparameter Andockgebühren")>
  <System.ComponentModel.Description("Feld: DockFeePriceListKey. <caption=Preisparameter Andockgebühren> <fielduse=edit> <prompt=Preisliste der Andockgebühren> <sort=42>")>
  <Display(Name:="Preisparameter Andockgebühren", ShortName:="Preisparameter Andockgebühren", Prompt:="Preisliste der Andockgebühren", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="DockFeePriceListKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
  Public Property DockFeePriceListKey() As Guid?
    Get
      ' Returns a nullable Guid, so a row with no price list assigned yields Nothing, and that
      ' value is handed unchanged to the search in DockFeePriceList.
      Return GetRowValue(Of Guid?)("DockFeePriceListKey")
    End Get
    Set(value As Guid?)
      ' The third argument "DockFeePriceList" is the same name the DockFeePriceList getter uses
      ' with GetRelObject and SetRelObject, which ties this key to that stored relation; if either
      ' string is renamed alone, the two no longer refer to the same entry.
      SetRowValue(Of Guid?)("DockFeePriceListKey", value, "DockFeePriceList")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeePriceListKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Preisparameter Andockgebühren</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Preisliste der Andockgebühren</para>
  ''' <para Name="sort">42</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Preisparameter Andockgebühren")>
  <System.ComponentModel.Description("Feld: DockFeePriceListKey. <caption=Preisparameter Andockgebühren> <fielduse=edit> <prompt=Preisliste der Andockgebühren> <sort=42>")>
  <Display(Name:="Preisparameter Andockgebühren", ShortName:="Preisparameter Andockgebühren", Prompt:="Preisliste der Andockgebühren", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeePriceListKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
  Public ReadOnly Property DockFeePriceList As DataRowObject
    Get
      ' The search below runs only when the relation store holds nothing under "DockFeePriceList";
      ' once a row has been stored, later reads return it without searching. If the search itself
      ' found nothing, this check is reached again on the next read and the search repeats.
      If GetRelObject(Of DataRowObject)("DockFeePriceList") Is Nothing Then
        ' The three guards run in this order because each one dereferences the object checked
        ' before it; a DocParam not yet attached to a manager, or an application without a
        ' PricingManager, returns Nothing instead of raising a NullReferenceException, and nothing
        ' is stored, so a later read can still resolve.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.PricingManager Is Nothing Then Return Nothing
        ' Searches PriceLists for the item whose "Key" equals DockFeePriceListKey and stores the
        ' result. Example: with the key set to G, the first read stores the price list row whose
        ' Key is G; a second read finds it at the check above and skips the search.
        SetRelObject("DockFeePriceList", Manager.Application.PricingManager.PriceLists.FindItem("Key", DockFeePriceListKey))
      End If
      ' The value is read back from the relation store rather than taken from FindItem directly,
      ' so callers always get whatever is held under "DockFeePriceList", whether it was stored
      ' just now or earlier.
      Return GetRelObject(Of DataRowObject)("DockFeePriceList")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">DockFeeUnitKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Mengeneinheit Andockgebühren</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Mengeneinheit der Andockgebühren</para>
  ''' <para Name="sort">43</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Mengeneinheit Andockgebühren")>
  <System.ComponentModel.Description("Feld: DockFeeUnitKey. <caption=Mengeneinheit Andockgebühren> <fielduse=edit> <prompt=Mengeneinheit der Andockgebühren> <sort=43>")>
  <Display(Name:="Mengeneinheit Andockgebühren", ShortName:="Mengeneinheit Andockgebühren", Prompt:="Mengeneinheit der Andockgebühren", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="DockFeeUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  Public Property DockFeeUnitKey() As Guid?
    Get
      ' Nothing means no unit of measure is chosen for the docking fee; DockFeeUnit then searches
      ' with that Nothing key.
      Return GetRowValue(Of Guid?)("DockFeeUnitKey")
    End Get
    Set(value As Guid?)
      ' "DockFeeUnit" must match the relation name used by the DockFeeUnit getter so the key and
      ' the stored unit stay paired.
      SetRowValue(Of Guid?)("DockFeeUnitKey", value, "DockFeeUnit")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeeUnitKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Mengeneinheit Andockgebühren</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Mengeneinheit der Andockgebühren</para>
  ''' <para Name="sort">43</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Mengeneinheit Andockgebühren")>
  <System.ComponentModel.Description("Feld: DockFeeUnitKey. <caption=Mengeneinheit Andockgebühren> <fielduse=edit> <prompt=Mengeneinheit der Andockgebühren> <sort=43>")>
  <Display(Name:="Mengeneinheit Andockgebühren", ShortName:="Mengeneinheit Andockgebühren", Prompt:="Mengeneinheit der Andockgebühren", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  Public ReadOnly Property DockFeeUnit As DataRowObject
    Get
      ' Same lazy pattern as the price list. A stored unit is reused, and a missing one is looked
      ' up on demand.
      If GetRelObject(Of DataRowObject)("DockFeeUnit") Is Nothing Then
        ' Guards against a detached object or an incomplete application; returning here stores
        ' nothing, so a later read can still resolve the unit.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        ' Units come from BaseDataManager, unlike price lists (PricingManager) and accounts
        ' (FinancialManager); changing the source collection here changes which table the key is
        ' matched against.
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Matches the "Key" column of Units against DockFeeUnitKey and stores the hit, or Nothing
        ' if no unit carries that key, under "DockFeeUnit".
        SetRelObject("DockFeeUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", DockFeeUnitKey))
      End If
      ' Returns the stored unit row, typed only as DataRowObject, so callers must read its columns
      ' through the generic row accessors or cast it themselves.
      Return GetRelObject(Of DataRowObject)("DockFeeUnit")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">DockFeeIncomeAccKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Ertragskonto</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Ertragskonto</para>
  ''' <para Name="sort">44</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Ertragskonto")>
  <System.ComponentModel.Description("Feld: DockFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=44>")>
  <Display(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="DockFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property DockFeeIncomeAccKey() As Guid?
    Get
      ' The income account key for the docking fee; the metadata marks it as view usage, so it is
      ' shown but not offered for editing, yet the setter below still accepts assignments from
      ' code.
      Return GetRowValue(Of Guid?)("DockFeeIncomeAccKey")
    End Get
    Set(value As Guid?)
      ' Passing "DockFeeIncomeAcc" links this key to the relation read by DockFeeIncomeAcc; keep
      ' both strings identical.
      SetRowValue(Of Guid?)("DockFeeIncomeAccKey", value, "DockFeeIncomeAcc")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeeIncomeAccKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Ertragskonto</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Ertragskonto</para>
  ''' <para Name="sort">44</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Ertragskonto")>
  <System.ComponentModel.Description("Feld: DockFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=44>")>
  <Display(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(False)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public ReadOnly Property DockFeeIncomeAcc As DataRowObject
    Get
      ' The stored account is reused on later reads; only an empty entry triggers a search of the
      ' accounts collection.
      If GetRelObject(Of DataRowObject)("DockFeeIncomeAcc") Is Nothing Then
        ' Each guard protects the next dereference; with no Manager, no Application or no
        ' FinancialManager the property returns Nothing and leaves the store untouched.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Looks up the account whose "Key" equals DockFeeIncomeAccKey in FinancialManager.Accounts
        ' and stores it under "DockFeeIncomeAcc".
        SetRelObject("DockFeeIncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", DockFeeIncomeAccKey))
      End If
      ' Returns whatever the store now holds, which is Nothing when no account carries that key.
      Return GetRelObject(Of DataRowObject)("DockFeeIncomeAcc")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">DockFeeCostCKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Kostenstelle</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenstelle</para>
  ''' <para Name="sort">45</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: DockFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=45>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="DockFeeCostCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property DockFeeCostCKey() As Guid?
    Get
      ' The cost centre key; its metadata points at tblAccounts, and the resolver below also
      ' searches Accounts, so it is matched against the same collection as the income account.
      Return GetRowValue(Of Guid?)("DockFeeCostCKey")
    End Get
    Set(value As Guid?)
      ' The relation name "DockFeeCostC" pairs this key with the DockFeeCostC resolver.
      SetRowValue(Of Guid?)("DockFeeCostCKey", value, "DockFeeCostC")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeeCostCKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Kostenstelle</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenstelle</para>
  ''' <para Name="sort">45</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: DockFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=45>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", Order:=45, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(False)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeCostCKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public ReadOnly Property DockFeeCostC As DataRowObject
    Get
      ' Search only when nothing is stored yet under "DockFeeCostC".
      If GetRelObject(Of DataRowObject)("DockFeeCostC") Is Nothing Then
        ' Guard chain in dereference order; an unattached object gets Nothing with no exception
        ' and nothing stored.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Searches FinancialManager.Accounts by "Key" using DockFeeCostCKey. Example: key C
        ' matches the account row with Key C, which is stored and returned on this and later
        ' reads.
        SetRelObject("DockFeeCostC", Manager.Application.FinancialManager.Accounts.FindItem("Key", DockFeeCostCKey))
      End If
      ' Returns the stored cost centre row or Nothing.
      Return GetRelObject(Of DataRowObject)("DockFeeCostC")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">DockFeeProfCKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Kostenträger</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenträger</para>
  ''' <para Name="sort">46</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenträger")>
  <System.ComponentModel.Description("Feld: DockFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=46>")>
  <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="DockFeeProfCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property DockFeeProfCKey() As Guid?
    Get
      ' The cost unit key for the docking fee, likewise resolved against the accounts collection.
      Return GetRowValue(Of Guid?)("DockFeeProfCKey")
    End Get
    Set(value As Guid?)
      ' "DockFeeProfC" links the key to the DockFeeProfC relation entry read below.
      SetRowValue(Of Guid?)("DockFeeProfCKey", value, "DockFeeProfC")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">DockFeeProfCKey</para>
  ''' <para Description>Container-Andockgebühren</para>
  ''' <para Name="caption">Kostenträger</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenträger</para>
  ''' <para Name="sort">46</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenträger")>
  <System.ComponentModel.Description("Feld: DockFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=46>")>
  <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", Order:=46, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(False)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="DockFeeProfCKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public ReadOnly Property DockFeeProfC As DataRowObject
    Get
      ' Reuses a stored cost unit; an empty entry leads to a search.
      If GetRelObject(Of DataRowObject)("DockFeeProfC") Is Nothing Then
        ' Each guard must precede the member access it protects; reordering them would dereference
        ' a null Manager or Application.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Finds the account whose "Key" equals DockFeeProfCKey in FinancialManager.Accounts and
        ' stores it under "DockFeeProfC".
        SetRelObject("DockFeeProfC", Manager.Application.FinancialManager.Accounts.FindItem("Key", DockFeeProfCKey))
      End If
      ' Returns the stored row, or Nothing if the key matched no account.
      Return GetRelObject(Of DataRowObject)("DockFeeProfC")
    End Get
  End Property
#End Region


#Region "Kehrichtgebühren"

  ''' <summary>
  ''' <para Name="Feld">WasteFee</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Kehrichtpreise J/N</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Kehrichtpreise gemäss Preisliste</para>
  ''' <para Name="sort">47</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kehrichtpreise J/N")>
  <System.ComponentModel.Description("Feld: WasteFee. <caption=Kehrichtpreise J/N> <fielduse=edit> <prompt=Kehrichtpreise gemäss Preisliste> <sort=47>")>
  <Display(Name:="Kehrichtpreise J/N", ShortName:="Kehrichtpreise J/N", Prompt:="Kehrichtpreise gemäss Preisliste", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="WasteFee", Usage:=Usage.Edit)>
  Public Property WasteFee As Boolean
    Get
      ' Switch for applying waste fees from a price list; an empty column reads as False, so the
      ' charge is off unless set.
      Return GetRowValue("WasteFee", False)
    End Get
    Set(value As Boolean)
      ' Writes the switch straight to the "WasteFee" column; it does not touch
      ' WasteFeePriceListKey or any other waste fee field.
      SetRowValue("WasteFee", value)
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">WasteFeePriceListKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Preisparameter Kehricht</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Preisliste der Kehrichtgebühren</para>
  ''' <para Name="sort">48</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Preisparameter Kehricht")>
  <System.ComponentModel.Description("Feld: WasteFeePriceListKey. <caption=Preisparameter Kehricht> <fielduse=edit> <prompt=Preisliste der Kehrichtgebühren> <sort=48>")>
  <Display(Name:="Preisparameter Kehricht", ShortName:="Preisparameter Kehricht", Prompt:="Preisliste der Kehrichtgebühren", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="WasteFeePriceListKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
  Public Property WasteFeePriceListKey() As Guid?
    Get
      ' Nothing when no waste fee price list is assigned, independent of whether WasteFee is True.
      Return GetRowValue(Of Guid?)("WasteFeePriceListKey")
    End Get
    Set(value As Guid?)
      ' "WasteFeePriceList" is the relation name read by the WasteFeePriceList getter; the two
      ' must stay identical.
      SetRowValue(Of Guid?)("WasteFeePriceListKey", value, "WasteFeePriceList")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">WasteFeePriceListKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Preisparameter Kehricht</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Preisliste der Kehrichtgebühren</para>
  ''' <para Name="sort">48</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Preisparameter Kehricht")>
  <System.ComponentModel.Description("Feld: WasteFeePriceListKey. <caption=Preisparameter Kehricht> <fielduse=edit> <prompt=Preisliste der Kehrichtgebühren> <sort=48>")>
  <Display(Name:="Preisparameter Kehricht", ShortName:="Preisparameter Kehricht", Prompt:="Preisliste der Kehrichtgebühren", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="WasteFeePriceListKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
  Public ReadOnly Property WasteFeePriceList As DataRowObject
    Get
      ' Only an empty relation entry triggers the price list search; a stored row is returned as
      ' is.
      If GetRelObject(Of DataRowObject)("WasteFeePriceList") Is Nothing Then
        ' Guards in dereference order; returning early stores nothing, so the list can still be
        ' resolved once a manager is attached.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        ' Waste fee price lists come from the same PricingManager collection as the docking fee
        ' price lists.
        If Manager.Application.PricingManager Is Nothing Then Return Nothing
        ' Searches PriceLists by "Key" with WasteFeePriceListKey and stores the hit or Nothing
        ' under "WasteFeePriceList".
        SetRelObject("WasteFeePriceList", Manager.Application.PricingManager.PriceLists.FindItem("Key", WasteFeePriceListKey))
      End If
      ' Returns the stored price list row for the waste fee.
      Return GetRelObject(Of DataRowObject)("WasteFeePriceList")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">WasteFeeUnitKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Mengeneinheit Kehricht</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Mengeneinheit der Kehrichtgebühren</para>
  ''' <para Name="sort">49</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Mengeneinheit Kehricht")>
  <System.ComponentModel.Description("Feld: WasteFeeUnitKey. <caption=Mengeneinheit Kehricht> <fielduse=edit> <prompt=Mengeneinheit der Kehrichtgebühren> <sort=49>")>
  <Display(Name:="Mengeneinheit Kehricht", ShortName:="Mengeneinheit Kehricht", Prompt:="Mengeneinheit der Kehrichtgebühren", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="WasteFeeUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  Public Property WasteFeeUnitKey() As Guid?
    Get
      ' The unit key for the waste fee; Nothing when no unit is chosen.
      Return GetRowValue(Of Guid?)("WasteFeeUnitKey")
    End Get
    Set(value As Guid?)
      ' The relation name "WasteFeeUnit" pairs this key with the WasteFeeUnit resolver.
      SetRowValue(Of Guid?)("WasteFeeUnitKey", value, "WasteFeeUnit")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">WasteFeeUnitKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Mengeneinheit Kehricht</para>
  ''' <para Name="fielduse">edit</para>
  ''' <para Name="prompt">Mengeneinheit der Kehrichtgebühren</para>
  ''' <para Name="sort">49</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Mengeneinheit Kehricht")>
  <System.ComponentModel.Description("Feld: WasteFeeUnitKey. <caption=Mengeneinheit Kehricht> <fielduse=edit> <prompt=Mengeneinheit der Kehrichtgebühren> <sort=49>")>
  <Display(Name:="Mengeneinheit Kehricht", ShortName:="Mengeneinheit Kehricht", Prompt:="Mengeneinheit der Kehrichtgebühren", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(True)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="WasteFeeUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  Public ReadOnly Property WasteFeeUnit As DataRowObject
    Get
      ' Reuses a stored unit; only an empty entry leads to a search of Units.
      If GetRelObject(Of DataRowObject)("WasteFeeUnit") Is Nothing Then
        ' Guard chain in dereference order; with no Manager, no Application or no BaseDataManager
        ' the result is Nothing and nothing is stored.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        ' Matches the "Key" column of BaseDataManager.Units against WasteFeeUnitKey and stores the
        ' result under "WasteFeeUnit".
        SetRelObject("WasteFeeUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", WasteFeeUnitKey))
      End If
      ' Returns the stored unit row or Nothing.
      Return GetRelObject(Of DataRowObject)("WasteFeeUnit")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">WasteFeeIncomeAccKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Ertragskonto</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Ertragskonto</para>
  ''' <para Name="sort">50</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Ertragskonto")>
  <System.ComponentModel.Description("Feld: WasteFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=50>")>
  <Display(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="WasteFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property WasteFeeIncomeAccKey() As Guid?
    Get
      ' The income account key for the waste fee, view usage in the metadata like its docking fee
      ' counterpart.
      Return GetRowValue(Of Guid?)("WasteFeeIncomeAccKey")
    End Get
    Set(value As Guid?)
      ' Passing "WasteFeeIncomeAcc" pairs the key with the WasteFeeIncomeAcc relation entry.
      SetRowValue(Of Guid?)("WasteFeeIncomeAccKey", value, "WasteFeeIncomeAcc")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">WasteFeeIncomeAccKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Ertragskonto</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Ertragskonto</para>
  ''' <para Name="sort">50</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Ertragskonto")>
  <System.ComponentModel.Description("Feld: WasteFeeIncomeAccKey. <caption=Ertragskonto> <fielduse=view> <prompt=Ertragskonto> <sort=50>")>
  <Display(Name:="Ertragskonto", ShortName:="Ertragskonto", Prompt:="Ertragskonto", Order:=50, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(False)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="WasteFeeIncomeAccKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public ReadOnly Property WasteFeeIncomeAcc As DataRowObject
    Get
      ' Searches only when nothing is stored under "WasteFeeIncomeAcc".
      If GetRelObject(Of DataRowObject)("WasteFeeIncomeAcc") Is Nothing Then
        ' Each guard protects the next member access; an unattached object returns Nothing without
        ' storing anything.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Finds the account whose "Key" equals WasteFeeIncomeAccKey in FinancialManager.Accounts
        ' and stores it.
        SetRelObject("WasteFeeIncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", WasteFeeIncomeAccKey))
      End If
      ' Returns the stored income account row or Nothing.
      Return GetRelObject(Of DataRowObject)("WasteFeeIncomeAcc")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">WasteFeeCostCKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Kostenstelle</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenstelle</para>
  ''' <para Name="sort">51</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: WasteFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=51>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="WasteFeeCostCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property WasteFeeCostCKey() As Guid?
    Get
      ' The cost centre key for the waste fee, matched against the accounts collection like the
      ' docking fee cost centre.
      Return GetRowValue(Of Guid?)("WasteFeeCostCKey")
    End Get
    Set(value As Guid?)
      ' "WasteFeeCostC" links this key to the relation read by WasteFeeCostC.
      SetRowValue(Of Guid?)("WasteFeeCostCKey", value, "WasteFeeCostC")
    End Set
  End Property
  ''' <summary>
  ''' <para Name="Feld">WasteFeeCostCKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Kostenstelle</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenstelle</para>
  ''' <para Name="sort">51</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenstelle")>
  <System.ComponentModel.Description("Feld: WasteFeeCostCKey. <caption=Kostenstelle> <fielduse=view> <prompt=Kostenstelle> <sort=51>")>
  <Display(Name:="Kostenstelle", ShortName:="Kostenstelle", Prompt:="Kostenstelle", Order:=51, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <Editable(False)>
  <Browsable(True)>
  <EntityMemberMetadata(FieldName:="WasteFeeCostCKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public ReadOnly Property WasteFeeCostC As DataRowObject
    Get
      ' A stored cost centre is reused; an empty entry triggers the lookup.
      If GetRelObject(Of DataRowObject)("WasteFeeCostC") Is Nothing Then
        ' Guards in dereference order so a missing Manager, Application or FinancialManager yields
        ' Nothing instead of an exception.
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        ' Searches FinancialManager.Accounts by "Key" with WasteFeeCostCKey and stores the hit or
        ' Nothing under "WasteFeeCostC".
        SetRelObject("WasteFeeCostC", Manager.Application.FinancialManager.Accounts.FindItem("Key", WasteFeeCostCKey))
      End If
      ' Returns the stored cost centre row.
      Return GetRelObject(Of DataRowObject)("WasteFeeCostC")
    End Get
  End Property

  ''' <summary>
  ''' <para Name="Feld">WasteFeeProfCKey</para>
  ''' <para Description>Container-Kehrichtgebühren</para>
  ''' <para Name="caption">Kostenträger</para>
  ''' <para Name="fielduse">view</para>
  ''' <para Name="prompt">Kostenträger</para>
  ''' <para Name="sort">52</para>
  ''' 
  ''' </summary>
  <System.ComponentModel.DisplayName("Kostenträger")>
  <System.ComponentModel.Description("Feld: WasteFeeProfCKey. <caption=Kostenträger> <fielduse=view> <prompt=Kostenträger> <sort=52>")>
  <Display(Name:="Kostenträger", ShortName:="Kostenträger", Prompt:="Kostenträger", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <Editable(False)>
  <Browsable(False)>
  <EntityMemberMetadata(FieldName:="WasteFeeProfCKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  Public Property WasteFeeProfCKey() As Guid?
    Get
      ' The cost unit key for the waste fee; Nothing when unset.
      Return GetRowValue(Of Guid?)("WasteFeeProfCKey")
    End Get
    Set(value As Guid?)
      ' Writes the key and passes "WasteFeeProfC" as the relation name tied to it, following the
      ' same naming as the other keys.
      SetRowValue(Of Guid?)("WasteFeeProfCKey", value, "WasteFeeProfC")
    End Set
  End Property

#End Region


End Class
