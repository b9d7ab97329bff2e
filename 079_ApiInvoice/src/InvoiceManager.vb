' Serves as the data-access hub for invoicing. It wraps the typed data set from GetInstance and
' exposes each table as a collection, created on first read and cached under its property name in
' the base class store through GetCollection and SetCollection. Price lists are filtered from the
' pricing manager by type codes read from app settings, and both managers are reached through the
' Application given to the constructor. CreateInvoice fills a new header from a DocParam template,
' first making sure the template has a doc source. Changing SelectedAdrKey drops the
' address-filtered header cache, and adding or removing headers requeries every doc type's header
' list.
Imports System.ComponentModel
Imports Api.AppSettings
Imports Api.Base
Imports Api.Common
Imports Api.Pricing
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
<DisplayName("InvoiceManager")>
Public Class InvoiceManager
  Inherits BaseManager(Of Gallanix.Dal.GallanixDataSet)
  Implements IInvoiceManager
#Region "Var"
  ''' <summary>
  ''' Backing store for DeductionAddTypes; stays Nothing until that property is first read.
  ''' </summary>
  Private _deductionAddTypes As Dictionary(Of Integer, String)
#Region "Db"
  ''' <summary>
  ''' Cached settings manager, filled on first access from Application; stays Nothing for as long as
  ''' Application is Nothing.
  ''' </summary>
  Private _AppSettingsManager As AppSettingsManager
  ''' <summary>
  ''' Cached pricing manager, filled the same way as the settings manager; GetPriceListsPerCode
  ''' returns Nothing while it is unavailable.
  ''' </summary>
  Private _PricingManager As PricingManager
  Private _currentLanguageCode As String
  ''' <summary>
  ''' Key used to build DocHdrsByAdrKey; it is Guid.Empty until a caller assigns it.
  ''' </summary>
  Private _selectedAdrKey As Guid
#End Region 'Db
#End Region 'Var
#Region "Prop"
  ''' <summary>
  ''' Maps deduction add-type codes to display labels, with code 0 for an amount and 1 for a
  ''' percent. The same dictionary instance is returned on every read, so a caller that edits it
  ''' changes it for all later readers.
  ''' </summary>
  Public ReadOnly Property DeductionAddTypes() As Dictionary(Of Integer, String)
    Get
      If _deductionAddTypes Is Nothing Then
        _deductionAddTypes = New Dictionary(Of Integer, String) From {
          {0, "0 - Betrag"},
          {1, "1 - Prozent"}
        }
      End If
      Return _deductionAddTypes
    End Get
  End Property
  ''' <summary>
  ''' The setter assigns only when the value differs and raises no change notification, unlike
  ''' SelectedAdrKey.
  ''' </summary>
  Public Property CurrentLanguageCode() As String
    Get
      Return _currentLanguageCode
    End Get
    Set(Value As String)
      ' With two arguments this resolves to the shared Object.Equals, which compares strings by
      ' value and case-sensitively and treats two Nothing values as equal.
      If Equals(Value, _currentLanguageCode) = False Then
        _currentLanguageCode = Value
      End If
    End Set
  End Property
  ''' <summary>
  ''' Article price lists, built from the article price codes in app settings. If
  ''' GetPriceListsPerCode returns Nothing, the cache stays empty and every read retries the lookup.
  ''' </summary>
  Public ReadOnly Property PartsPriceLists As PriceLists
    Get
      If GetCollection(NameOf(PartsPriceLists)) Is Nothing Then
        SetCollection(NameOf(PartsPriceLists), GetPriceListsPerCode(AppSettingsHelper.GetPriceCodeArticle(AppSettingsManager)))
      End If

      Return GetCollection(Of PriceLists)(NameOf(PartsPriceLists))
    End Get
  End Property
  ''' <summary>
  ''' Same pattern as PartsPriceLists, using the object-item price codes from settings; the result
  ''' is cached under its own name.
  ''' </summary>
  Public ReadOnly Property RecyclePriceLists As PriceLists
    Get
      If GetCollection(NameOf(RecyclePriceLists)) Is Nothing Then
        SetCollection(NameOf(RecyclePriceLists), GetPriceListsPerCode(AppSettingsHelper.GetPriceCodeObjectItem(AppSettingsManager)))
      End If

      Return GetCollection(Of PriceLists)(NameOf(RecyclePriceLists))
    End Get
  End Property
  ''' <summary>
  ''' Same pattern, using the waste-type price codes; each of the three price list properties keeps
  ''' a separate cached PriceLists.
  ''' </summary>
  Public ReadOnly Property WastePriceLists As PriceLists
    Get
      If GetCollection(NameOf(WastePriceLists)) Is Nothing Then
        SetCollection(NameOf(WastePriceLists), GetPriceListsPerCode(AppSettingsHelper.GetPriceCodeWasteType(AppSettingsManager)))
      End If

      Return GetCollection(Of PriceLists)(NameOf(WastePriceLists))
    End Get
  End Property
#Region "Db"
  ''' <summary>
  ''' Checks Application before touching it, so a manager built without an application yields
  ''' Nothing here instead of throwing. CType throws InvalidCastException if
  ''' Application.AppSettingsManager holds another type.
  ''' </summary>
  Private ReadOnly Property AppSettingsManager As AppSettingsManager
    Get
      If Application Is Nothing Then Return Nothing
      If _AppSettingsManager Is Nothing Then
        _AppSettingsManager = CType(Application.AppSettingsManager, AppSettingsManager)
      End If
      Return _AppSettingsManager
    End Get
  End Property
  ''' <summary>
  ''' Resolved and cached the same way as AppSettingsManager; the result is reused for the lifetime
  ''' of this manager.
  ''' </summary>
  Private ReadOnly Property PricingManager As PricingManager
    Get
      If Application Is Nothing Then Return Nothing
      If _PricingManager Is Nothing Then
        _PricingManager = CType(Application.PricingManager, PricingManager)
      End If
      Return _PricingManager
    End Get
  End Property
#End Region 'DB
#End Region 'Prop
#Region "Func"
  ''' <summary>
  ''' Splits typeCodes at commas and semicolons and drops empty pieces, so "A,B;;C" gives A, B and
  ''' C. A price list is kept when its PListType.TypeCode equals any piece, ignoring case under the
  ''' current culture. Lists with no PListType are never kept, and the result is empty rather than
  ''' Nothing when nothing matches.
  ''' </summary>
  Private Function GetPriceListsPerCode(typeCodes As String) As PriceLists
    If PricingManager Is Nothing Then Return Nothing

    Dim pTypeArr() As String = typeCodes.Split(New Char() {","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
    ' Each price list is tested against the split codes and returns True on the first match; the
    ' filtered result is copied into a List before it is wrapped.
    Dim priceLists = PricingManager.PriceLists.Where(Function(itm)
                                                       If itm.PListType IsNot Nothing Then
                                                         For Each ptc In pTypeArr
                                                           If String.Equals(itm.PListType.TypeCode, ptc, StringComparison.CurrentCultureIgnoreCase) Then Return True
                                                         Next
                                                         Return False
                                                       Else
                                                         Return False
                                                       End If
                                                     End Function).ToList()
    Return New PriceLists(PricingManager, priceLists)
  End Function
  ''' <summary>
  ''' Returns the first doc type flagged IsDefaultType, or Nothing when the collection is empty or
  ''' no row carries the flag. Reading DocTypes loads and caches that collection on first use.
  ''' </summary>
  Public Function GetDefaultDocType() As DocType
    If DocTypes.Count = 0 Then Return Nothing
    Return DocTypes.Where(Function(itm) itm.IsDefaultType).FirstOrDefault()
  End Function
  ''' <summary>
  ''' Same lookup for the default DocParam through IsDefaultParam; if several rows are flagged, the
  ''' first one in collection order wins.
  ''' </summary>
  Public Function GetDefaultDocParam() As DocParam
    If DocParams.Count = 0 Then Return Nothing
    Return DocParams.Where(Function(itm) itm.IsDefaultParam).FirstOrDefault()
  End Function
  ''' <summary>
  ''' Funktion sucht einen <see cref="DocSource"/> .
  ''' </summary>
  ''' <remarks>
  ''' <see cref="DocSource"/> werden normalerweise im ToolStart über Schnittstellengeneratoren importiert.
  ''' Bei neuen <see cref="DocSource"/> muss als default auch die <see cref="DocPrintSetting"/> neu gesetzt werden!
  ''' </remarks>
  <Obsolete>
  Public Function GetDocSource(sourceNbr As Integer) As DocSource
    ' Numbers zero and below are rejected before any lookup, so a new source is never created for
    ' them.
    If sourceNbr <= 0 Then Throw New ArgumentException("SourcNbr muss eine positive Zahl sein!", NameOf(sourceNbr))

    Dim ds As DocSource = Nothing
    ' Finds an existing source by number. Creating one only when the lookup fails keeps repeated
    ' calls with the same number from adding duplicate rows.
    If DocSources.Count > 0 Then ds = DocSources.Where(Function(itm) itm.SourceNbr = sourceNbr).FirstOrDefault
    If ds Is Nothing Then
      ' The new row is added, numbered and named before it is saved. For a positive number without
      ' a name mapping, GetDocSourceName throws after AddNew and before Save.
      ds = DocSources.AddNew()
      ds.SourceNbr = sourceNbr
      ds.SourceName = GetDocSourceName(sourceNbr)
      ' Saving at once makes the new source's Key available to callers such as CreateInvoice,
      ' which store it on a DocParam.
      DocSources.Save(False)
    End If

    Return ds
  End Function
  ''' <summary>
  ''' Maps source numbers 1 to 4 to fixed display names. Any other positive number throws
  ''' InvalidOperationException, so GetDocSource can only create sources for these four numbers.
  ''' </summary>
  Private Function GetDocSourceName(sourceNbr As Integer) As String
    If sourceNbr <= 0 Then Throw New ArgumentException("SourcNbr muss eine positive Zahl sein!", NameOf(sourceNbr))

    Select Case sourceNbr
      Case 1
        Return "Fakturalauf Wertstoff"
      Case 2
        Return "Fakturalauf Kehricht"
      Case 3
        Return "Fakturalauf Miete"
      Case 4
        Return "Fahrzeugwaage"
      Case Else
        Throw New InvalidOperationException("Kein DocSource-Name gefunden!")
    End Select
  End Function
  ''' <summary>
  ''' Checks whether an invoice run with this number exists by requerying a dedicated InvoiceRuns
  ''' collection built for runNr. A number of zero or below returns False without a query. The
  ''' collection is disposed by the Using block and never enters the manager's cache.
  ''' </summary>
  Friend Function ExistsInvRunNr(runNr As Integer) As Boolean
    If runNr <= 0 Then Return False

    Using t As New InvoiceRuns(Me, runNr)
      t.Requery()
      If t.Count = 0 Then
        Return False
      Else
        Return True
      End If
    End Using
  End Function
  ''' <summary>
  ''' Keeps the header lists held by each DocType in step with the manager's DocHdrs collection.
  ''' Only Add and Remove actions on that collection trigger a requery; Replace, Move, Reset and
  ''' changes to other collections are ignored. The cost grows with the number of doc types, since
  ''' every one is requeried.
  ''' </summary>
  Private Sub InvoiceManager_RelCollectionChanged(sender As Object, e As RelCollectionChangedEventArgs) Handles Me.RelCollectionChanged
    If e.PropertyName = NameOf(DocHdrs) Then
      If e.NotifyCollectionChangedEventArgs.Action = Specialized.NotifyCollectionChangedAction.Add OrElse
         e.NotifyCollectionChangedEventArgs.Action = Specialized.NotifyCollectionChangedAction.Remove Then
        For Each itm In DocTypes : itm.DocHdrs.Requery() : Next
      End If
    End If
  End Sub

  ''' <summary>
  ''' Erstellen einer neuen Rechnung
  ''' </summary>
  ''' <param name="docParam">Datenschema welches als Vorlage dient</param>
  ''' <param name="invDate">Rechnungsdatum</param>
  ''' <param name="sourceNbr">Quelle welche die Rechnung erzeugt hat</param>
  ''' <param name="invAdrKey">Rechnungsadresse</param>
  ''' <param name="invContact">Rechnungskontakt</param>
  ''' <param name="isInvoiceRun">Nummerkreise sollen fortgeschrieben werden</param>
  Friend Function CreateInvoice(docParam As DocParam, invDate As Date, sourceNbr As Integer, invAdrKey As Guid, invContact As String, Optional isInvoiceRun As Boolean = False) As DocHdr
    ' Builds one header from the template, in this order: resolve the doc source, add the header,
    ' copy template keys, draw numbers, apply address-derived data, then fill blank texts. Any
    ' exception inside, including the argument check, is rethrown as InvalidOperationException
    ' with the original as InnerException.
    Dim dh As DocHdr = Nothing
    Try
      ' An empty address key is rejected before anything is added or saved, so a failed call
      ' leaves no header behind.
      If invAdrKey = Guid.Empty Then Throw New ArgumentNullException(NameOf(invAdrKey))

      ' A template without a source gets one through GetDocSource and is saved at once, so later
      ' invoices from the same template reuse that source. A Nothing docParam fails here and is
      ' wrapped like any other error.
      If docParam.DocSource Is Nothing Then docParam.DocSourceKey = GetDocSource(sourceNbr).Key : docParam.Save(False)

      ' The header goes into the collection cached under DocHdrsNld. The True argument only
      ' matters if that cache is still empty; otherwise the instance already cached is reused
      ' whatever flag it was created with.
      dh = DocHdrsNld(True).AddNew()
      With dh
        ' Change events stay off while the fields are filled and come back on after EndEdit, so
        ' listeners see the finished header instead of each assignment.
        .RaiseChangeEvents = False
        .DocParamKey = docParam.Key
        .DocTypeKey = docParam.DocTypeKey
        .InvDate = invDate
        .PaymentTermKey = docParam.PayTermKey
        ' InvDate and PaymentTermKey are assigned before this call; moving it higher would run it
        ' before those values are set.
        .CalculatePayTerm()
        .BillerAddressKey = docParam.BillerAddressKey
        .IBANNumber = docParam.IBANNumber

        ' The number requests always pass opposite flags: an invoice run passes False then True,
        ' and a normal invoice passes True then False. The parameter doc ties invoice runs to
        ' advancing the numbering ranges.
        .DocNr = docParam.GetNextNumber(DocSearchBy.DocNbr, Not isInvoiceRun, isInvoiceRun)
        .InvNbr = docParam.GetNextNumber(DocSearchBy.InvNbr, Not isInvoiceRun, isInvoiceRun)
        .AccNbr = docParam.GetNextNumber(DocSearchBy.AccNbr, Not isInvoiceRun, isInvoiceRun)

        ' The address key and contact are set before the Take calls and CopyAdrToDocHdr that
        ' follow, so those run against this address rather than an empty key.
        .InvAddressKey = invAdrKey
        .InvContact = invContact
        .TakeLanguageFromInvAdr()
        .TakeTextsFromInvAdr()
        .TakeEMailFromInvAdress()
        .TakeValuesFromDocType()
        .CopyAdrToDocHdr()
        ' Additions and deductions are taken from the template after the address steps, and the
        ' source key is then copied from the template, which is resolved by now.
        .TakeAdditionsAndDeductions(docParam)
        .DocSourceKey = docParam.DocSourceKey
        .OurRef = docParam.OurRef

        ' Header and footer texts fall back to the template only when the earlier steps left them
        ' blank or whitespace, so a text already filled in this method wins.
        If String.IsNullOrWhiteSpace(.IndInvoiceTxtxT1) Then .IndInvoiceTxtxT1 = docParam.GetHeaderText1()
        If String.IsNullOrWhiteSpace(.IndInvoiceTxtxT2) Then .IndInvoiceTxtxT2 = docParam.GetHeaderText2()
        If String.IsNullOrWhiteSpace(.IndInvoiceTxtxB1) Then .IndInvoiceTxtxB1 = docParam.GetFooterText1()
        If String.IsNullOrWhiteSpace(.IndInvoiceTxtxB2) Then .IndInvoiceTxtxB2 = docParam.GetFooterText2()

        ' EndEdit commits the pending field changes before change events are turned back on.
        .EndEdit()
        .RaiseChangeEvents = True
      End With
    Catch ex As Exception
      ' Callers always get InvoiceStrings.ErrorCreateInvoice as the outer message; the real cause,
      ' such as the missing address key, is in InnerException.
      Throw New InvalidOperationException(InvoiceStrings.ErrorCreateInvoice, ex)
    End Try

    Return dh
  End Function

  ''' <summary>
  ''' Setting the key raises PropertyChanging and PropertyChanged and drops the cached
  ''' DocHdrsByAdrKey, so the next read builds a collection for the new key. Assigning the current
  ''' value does nothing.
  ''' </summary>
  Public Property SelectedAdrKey() As Guid
    Get
      Return _selectedAdrKey
    End Get
    Set(Value As Guid)
      If _selectedAdrKey = Value = False Then
        OnPropertyChanging(NameOf(SelectedAdrKey))
        _selectedAdrKey = Value
        OnPropertyChanged(NameOf(SelectedAdrKey))
        RemoveCollection("DocHdrsByAdrKey", True)
      End If
    End Set
  End Property
  ''' <summary>
  ''' Creates a header collection from SelectedAdrKey on first read and keeps it until the key
  ''' changes. With the key still at Guid.Empty, the collection is built with that empty key.
  ''' </summary>
  Public ReadOnly Property DocHdrsByAdrKey() As DocHdrs
    Get
      If GetCollection(NameOf(DocHdrsByAdrKey)) Is Nothing Then
        SetCollection(NameOf(DocHdrsByAdrKey), New DocHdrs(Me, SelectedAdrKey))
      End If
      Return GetCollection(Of DocHdrs)(NameOf(DocHdrsByAdrKey))
    End Get
  End Property

#End Region 'Func
#Region "New, Load, Find"
  ''' <summary>
  ''' Passes the data set from GetInstance to the base class and stores the application. A Nothing
  ''' application makes AppSettingsManager and PricingManager return Nothing.
  ''' </summary>
  Public Sub New(application As IApplication)
    MyBase.New(Gallanix.Dal.GallanixDataSet.GetInstance)
    _application = application
  End Sub

  Private _application As IApplication

  Public ReadOnly Property Application As IApplication Implements IInvoiceManager.Application
    Get
      Return _application
    End Get
  End Property

  ''' <summary>
  ''' CurrentUser, CompanyNr and FinYearNr keep no state here and read and write the data set
  ''' directly, so every user of that data set sees the change.
  ''' </summary>
  Public Property CurrentUser As String Implements IInvoiceManager.CurrentUser
    Get
      Return Me.DS.CurrentUser
    End Get
    Set(ByVal Value As String)
      Me.DS.CurrentUser = Value
    End Set
  End Property

  Public Property CompanyNr As Integer Implements IInvoiceManager.CompanyNr
    Get
      Return Me.DS.CompanyNr
    End Get
    Set(ByVal Value As Integer)
      Me.DS.CompanyNr = Value
    End Set
  End Property

  Public Property FinYearNr As Integer Implements IInvoiceManager.FinYearNr
    Get
      Return Me.DS.FinYearNr
    End Get
    Set(ByVal Value As Integer)
      Me.DS.FinYearNr = Value
    End Set
  End Property

  ''' <summary>
  ''' Each table has a plain property that builds its collection with the loading constructor and an
  ''' Nld twin that passes noLoadData. Both are cached under their own names, so they are separate
  ''' instances.
  ''' </summary>
  Public ReadOnly Property PrintDefsUsers() As PrintDefsUsers
    Get
      If Me.GetCollection(NameOf(PrintDefsUsers)) Is Nothing Then
        Me.SetCollection(NameOf(PrintDefsUsers), New PrintDefsUsers(Me))
      End If
      Return Me.GetCollection(Of PrintDefsUsers)(NameOf(PrintDefsUsers))
    End Get
  End Property
  ''' <summary>
  ''' This is the class's default property, so manager(flag) returns this collection. Like every Nld
  ''' property, it keeps the first instance created, whatever flag later calls pass.
  ''' </summary>
  Default Public ReadOnly Property PrintDefsUsersNld(ByVal noLoadData As Boolean) As PrintDefsUsers
    Get
      If Me.GetCollection(NameOf(PrintDefsUsersNld)) Is Nothing Then
        Me.SetCollection(NameOf(PrintDefsUsersNld), New PrintDefsUsers(Me, noLoadData))
      End If
      Return Me.GetCollection(Of PrintDefsUsers)(NameOf(PrintDefsUsersNld))
    End Get
  End Property
  ''' <summary>
  ''' Deductions follows the same lazy, name-keyed caching; the first read builds and caches the
  ''' collection, and later reads return that same instance.
  ''' </summary>
  Public ReadOnly Property Deductions() As Deductions
    Get
      If Me.GetCollection(NameOf(Deductions)) Is Nothing Then
        Me.SetCollection(NameOf(Deductions), New Deductions(Me))
      End If
      Return Me.GetCollection(Of Deductions)(NameOf(Deductions))
    End Get
  End Property
  Public ReadOnly Property DeductionsNld(ByVal noLoadData As Boolean) As Deductions
    Get
      If Me.GetCollection(NameOf(DeductionsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DeductionsNld), New Deductions(Me, noLoadData))
      End If
      Return Me.GetCollection(Of Deductions)(NameOf(DeductionsNld))
    End Get
  End Property
  Public ReadOnly Property DeliverTypes() As DeliverTypes
    Get
      If Me.GetCollection(NameOf(DeliverTypes)) Is Nothing Then
        Me.SetCollection(NameOf(DeliverTypes), New DeliverTypes(Me))
      End If
      Return Me.GetCollection(Of DeliverTypes)(NameOf(DeliverTypes))
    End Get
  End Property
  Public ReadOnly Property DeliverTypesNld(ByVal noLoadData As Boolean) As DeliverTypes
    Get
      If Me.GetCollection(NameOf(DeliverTypesNld)) Is Nothing Then
        Me.SetCollection(NameOf(DeliverTypesNld), New DeliverTypes(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DeliverTypes)(NameOf(DeliverTypesNld))
    End Get
  End Property
  Public ReadOnly Property DocDetails() As DocDetails
    Get
      If Me.GetCollection(NameOf(DocDetails)) Is Nothing Then
        Me.SetCollection(NameOf(DocDetails), New DocDetails(Me))
      End If
      Return Me.GetCollection(Of DocDetails)(NameOf(DocDetails))
    End Get
  End Property
  Public ReadOnly Property DocDetailsNld(ByVal noLoadData As Boolean) As DocDetails
    Get
      If Me.GetCollection(NameOf(DocDetailsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocDetailsNld), New DocDetails(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocDetails)(NameOf(DocDetailsNld))
    End Get
  End Property
  ''' <summary>
  ''' The RelCollectionChanged handler watches changes reported under this collection's name, while
  ''' CreateInvoice adds headers through the separate DocHdrsNld instance.
  ''' </summary>
  Public ReadOnly Property DocHdrs() As DocHdrs
    Get
      If Me.GetCollection(NameOf(DocHdrs)) Is Nothing Then
        Me.SetCollection(NameOf(DocHdrs), New DocHdrs(Me))
      End If
      Return Me.GetCollection(Of DocHdrs)(NameOf(DocHdrs))
    End Get
  End Property
  Public ReadOnly Property DocHdrsNld(ByVal noLoadData As Boolean) As DocHdrs
    Get
      If Me.GetCollection(NameOf(DocHdrsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocHdrsNld), New DocHdrs(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocHdrs)(NameOf(DocHdrsNld))
    End Get
  End Property
  Public ReadOnly Property DocParams() As DocParams
    Get
      If Me.GetCollection(NameOf(DocParams)) Is Nothing Then
        Me.SetCollection(NameOf(DocParams), New DocParams(Me))
      End If
      Return Me.GetCollection(Of DocParams)(NameOf(DocParams))
    End Get
  End Property
  Public ReadOnly Property DocParamsNld(ByVal noLoadData As Boolean) As DocParams
    Get
      If Me.GetCollection(NameOf(DocParamsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocParamsNld), New DocParams(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocParams)(NameOf(DocParamsNld))
    End Get
  End Property
  ''' <summary>
  ''' GetDocSource looks up and adds sources in this cached collection, so rows it creates appear
  ''' here without a reload.
  ''' </summary>
  Public ReadOnly Property DocSources() As DocSources
    Get
      If Me.GetCollection(NameOf(DocSources)) Is Nothing Then
        Me.SetCollection(NameOf(DocSources), New DocSources(Me))
      End If
      Return Me.GetCollection(Of DocSources)(NameOf(DocSources))
    End Get
  End Property
  Public ReadOnly Property DocSourcesNld(ByVal noLoadData As Boolean) As DocSources
    Get
      If Me.GetCollection(NameOf(DocSourcesNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocSourcesNld), New DocSources(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocSources)(NameOf(DocSourcesNld))
    End Get
  End Property
  Public ReadOnly Property DocTypes() As DocTypes
    Get
      If Me.GetCollection(NameOf(DocTypes)) Is Nothing Then
        Me.SetCollection(NameOf(DocTypes), New DocTypes(Me))
      End If
      Return Me.GetCollection(Of DocTypes)(NameOf(DocTypes))
    End Get
  End Property
  Public ReadOnly Property DocTypesNld(ByVal noLoadData As Boolean) As DocTypes
    Get
      If Me.GetCollection(NameOf(DocTypesNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocTypesNld), New DocTypes(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocTypes)(NameOf(DocTypesNld))
    End Get
  End Property
  Public ReadOnly Property InvAdditions() As InvAdditions
    Get
      If Me.GetCollection(NameOf(InvAdditions)) Is Nothing Then
        Me.SetCollection(NameOf(InvAdditions), New InvAdditions(Me))
      End If
      Return Me.GetCollection(Of InvAdditions)(NameOf(InvAdditions))
    End Get
  End Property
  Public ReadOnly Property InvAdditionsNld(ByVal noLoadData As Boolean) As InvAdditions
    Get
      If Me.GetCollection(NameOf(InvAdditionsNld)) Is Nothing Then
        Me.SetCollection(NameOf(InvAdditionsNld), New InvAdditions(Me, noLoadData))
      End If
      Return Me.GetCollection(Of InvAdditions)(NameOf(InvAdditionsNld))
    End Get
  End Property
  Public ReadOnly Property PrinterDefNames() As PrinterDefNames
    Get
      If Me.GetCollection(NameOf(PrinterDefNames)) Is Nothing Then
        Me.SetCollection(NameOf(PrinterDefNames), New PrinterDefNames(Me))
      End If
      Return Me.GetCollection(Of PrinterDefNames)(NameOf(PrinterDefNames))
    End Get
  End Property
  Public ReadOnly Property PrinterDefNamesNld(ByVal noLoadData As Boolean) As PrinterDefNames
    Get
      If Me.GetCollection(NameOf(PrinterDefNamesNld)) Is Nothing Then
        Me.SetCollection(NameOf(PrinterDefNamesNld), New PrinterDefNames(Me, noLoadData))
      End If
      Return Me.GetCollection(Of PrinterDefNames)(NameOf(PrinterDefNamesNld))
    End Get
  End Property
  Public ReadOnly Property DocDetailHists() As DocDetailHists
    Get
      If Me.GetCollection(NameOf(DocDetailHists)) Is Nothing Then
        Me.SetCollection(NameOf(DocDetailHists), New DocDetailHists(Me))
      End If
      Return Me.GetCollection(Of DocDetailHists)(NameOf(DocDetailHists))
    End Get
  End Property
  Public ReadOnly Property DocDetailHistsNld(ByVal noLoadData As Boolean) As DocDetailHists
    Get
      If Me.GetCollection(NameOf(DocDetailHistsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocDetailHistsNld), New DocDetailHists(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocDetailHists)(NameOf(DocDetailHistsNld))
    End Get
  End Property
  Public ReadOnly Property DocHdrHists() As DocHdrHists
    Get
      If Me.GetCollection(NameOf(DocHdrHists)) Is Nothing Then
        Me.SetCollection(NameOf(DocHdrHists), New DocHdrHists(Me))
      End If
      Return Me.GetCollection(Of DocHdrHists)(NameOf(DocHdrHists))
    End Get
  End Property
  Public ReadOnly Property DocHdrHistsNld(ByVal noLoadData As Boolean) As DocHdrHists
    Get
      If Me.GetCollection(NameOf(DocHdrHistsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocHdrHistsNld), New DocHdrHists(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocHdrHists)(NameOf(DocHdrHistsNld))
    End Get
  End Property
  ''' <summary>
  ''' This cached collection is separate from the temporary per-number collections that
  ''' ExistsInvRunNr creates and disposes.
  ''' </summary>
  Public ReadOnly Property InvoiceRuns() As InvoiceRuns
    Get
      If Me.GetCollection(NameOf(InvoiceRuns)) Is Nothing Then
        Me.SetCollection(NameOf(InvoiceRuns), New InvoiceRuns(Me))
      End If
      Return Me.GetCollection(Of InvoiceRuns)(NameOf(InvoiceRuns))
    End Get
  End Property
  Public ReadOnly Property InvoiceRunsNld(ByVal noLoadData As Boolean) As InvoiceRuns
    Get
      If Me.GetCollection(NameOf(InvoiceRunsNld)) Is Nothing Then
        Me.SetCollection(NameOf(InvoiceRunsNld), New InvoiceRuns(Me, noLoadData))
      End If
      Return Me.GetCollection(Of InvoiceRuns)(NameOf(InvoiceRunsNld))
    End Get
  End Property
  Public ReadOnly Property DocInvNumberings() As DocInvNumberings
    Get
      If Me.GetCollection(NameOf(DocInvNumberings)) Is Nothing Then
        Me.SetCollection(NameOf(DocInvNumberings), New DocInvNumberings(Me))
      End If
      Return Me.GetCollection(Of DocInvNumberings)(NameOf(DocInvNumberings))
    End Get
  End Property
  Public ReadOnly Property DocInvNumberingsNld(ByVal noLoadData As Boolean) As DocInvNumberings
    Get
      If Me.GetCollection(NameOf(DocInvNumberingsNld)) Is Nothing Then
        Me.SetCollection(NameOf(DocInvNumberingsNld), New DocInvNumberings(Me, noLoadData))
      End If
      Return Me.GetCollection(Of DocInvNumberings)(NameOf(DocInvNumberingsNld))
    End Get
  End Property
  ''' <summary>
  ''' Explicit interface members return the same cached instances as the public properties, typed as
  ''' IDataTableObject, so interface callers and direct callers share one collection per name.
  ''' </summary>
  Private ReadOnly Property IInvoiceManager_PrintDefsUsers As IDataTableObject Implements IInvoiceManager.PrintDefsUsers
    Get
      Return Me.PrintDefsUsers
    End Get
  End Property

  ''' <summary>
  ''' Forwards the flag to the Nld property, so interface callers are also bound by its
  ''' first-instance caching.
  ''' </summary>
  Private ReadOnly Property IInvoiceManager_PrintDefsUsersNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.PrintDefsUsersNld
    Get
      Return Me.PrintDefsUsersNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_Deductions As IDataTableObject Implements IInvoiceManager.Deductions
    Get
      Return Me.Deductions
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DeductionsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DeductionsNld
    Get
      Return Me.DeductionsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DeliverTypes As IDataTableObject Implements IInvoiceManager.DeliverTypes
    Get
      Return Me.DeliverTypes
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DeliverTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DeliverTypesNld
    Get
      Return Me.DeliverTypesNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocDetails As IDataTableObject Implements IInvoiceManager.DocDetails
    Get
      Return Me.DocDetails
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocDetailsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocDetailsNld
    Get
      Return Me.DocDetailsNld(noLoadData)
    End Get
  End Property

  ''' <summary>
  ''' Returns the same cached DocHdrs whose Add and Remove changes drive the doc-type requery
  ''' handler.
  ''' </summary>
  Private ReadOnly Property IInvoiceManager_DocHdrs As IDataTableObject Implements IInvoiceManager.DocHdrs
    Get
      Return Me.DocHdrs
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocHdrsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocHdrsNld
    Get
      Return Me.DocHdrsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocParams As IDataTableObject Implements IInvoiceManager.DocParams
    Get
      Return Me.DocParams
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocParamsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocParamsNld
    Get
      Return Me.DocParamsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocSources As IDataTableObject Implements IInvoiceManager.DocSources
    Get
      Return Me.DocSources
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocSourcesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocSourcesNld
    Get
      Return Me.DocSourcesNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocTypes As IDataTableObject Implements IInvoiceManager.DocTypes
    Get
      Return Me.DocTypes
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocTypesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocTypesNld
    Get
      Return Me.DocTypesNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_InvAdditions As IDataTableObject Implements IInvoiceManager.InvAdditions
    Get
      Return Me.InvAdditions
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_InvAdditionsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.InvAdditionsNld
    Get
      Return Me.InvAdditionsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_PrinterDefNames As IDataTableObject Implements IInvoiceManager.PrinterDefNames
    Get
      Return Me.PrinterDefNames
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_PrinterDefNamesNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.PrinterDefNamesNld
    Get
      Return Me.PrinterDefNamesNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocDetailHists As IDataTableObject Implements IInvoiceManager.DocDetailHists
    Get
      Return Me.DocDetailHists
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocDetailHistsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocDetailHistsNld
    Get
      Return Me.DocDetailHistsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocHdrHists As IDataTableObject Implements IInvoiceManager.DocHdrHists
    Get
      Return Me.DocHdrHists
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocHdrHistsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocHdrHistsNld
    Get
      Return Me.DocHdrHistsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_InvoiceRuns As IDataTableObject Implements IInvoiceManager.InvoiceRuns
    Get
      Return Me.InvoiceRuns
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_InvoiceRunsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.InvoiceRunsNld
    Get
      Return Me.InvoiceRunsNld(noLoadData)
    End Get
  End Property

  Private ReadOnly Property IInvoiceManager_DocInvNumberings As IDataTableObject Implements IInvoiceManager.DocInvNumberings
    Get
      Return Me.DocInvNumberings
    End Get
  End Property

  ''' <summary>
  ''' Last of the forwarding pairs; each Nld member is reached through its typed property, so the
  ''' cache key is always that property's name.
  ''' </summary>
  Private ReadOnly Property IInvoiceManager_DocInvNumberingsNld(ByVal noLoadData As Boolean) As IDataTableObject Implements IInvoiceManager.DocInvNumberingsNld
    Get
      Return Me.DocInvNumberingsNld(noLoadData)
    End Get
  End Property

#End Region 'New, Load, Find


End Class 'InvoiceManager
