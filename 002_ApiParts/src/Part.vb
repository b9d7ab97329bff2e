' Represents one row of the parts table. Each column is a property that reads and writes the data
' row through GetRowValue and SetRowValue, and attributes on each property carry the column name,
' length, usage, foreign-key target and captions. OnPropertyChanged keeps the exclusive and
' inclusive sales prices in step through the sales tax (TaxCodeER, TaxER), and the purchase prices
' through the purchase tax (TaxCodeA, TaxA). When no tax code is set, it takes a default code from
' the application settings. Foreign keys resolve lazily into related objects cached by relation
' name. IVatConvertion maps Tax1 and Tax2 onto the two tax codes, and IComparable orders parts by
' PartNr.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports System.Text
Imports Api.AppSettings
Imports Api.Financial
Imports Api.Common
Imports Ixtelix.Data
Imports Ixtelix.Core

''' <summary>
''' Tabelle: tblParts. Artikelstamm (Parts)
''' </summary>
<DisplayName("Artikelstamm")>
<Description("Tabelle: tblParts. Artikelstamm (Parts)")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblParts", DataTableName:="Parts", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="PartNr")>
Public Class Part
  Inherits DataRowObject(Of PartsManager)
  Implements IVatConvertion, IComparable, IComparable(Of Part)

  ''' <summary>
  ''' Gesamtbeschreibung Deutsch (Concat part_desc1D til part_desc3D)
  ''' </summary>
  Public ReadOnly Property FullDescD As String
    Get
      Dim str As New StringBuilder()
      If Not String.IsNullOrWhiteSpace(Partdesc1D) Then str.Append(Partdesc1D)
      If Not String.IsNullOrWhiteSpace(Partdesc2D) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc2D)
      End If
      If Not String.IsNullOrWhiteSpace(Partdesc3D) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc3D)
      End If
      Return str.ToString
    End Get
  End Property

  ''' <summary>
  ''' Gesamtbeschreibung Französisch (Concat part_desc1F til part_desc3F)
  ''' </summary>
  Public ReadOnly Property FullDescF As String
    Get
      ' Applies the same joining rule as FullDescD to the three French lines, in order 1, 2, 3,
      ' skipping blank ones.
      Dim str As New StringBuilder()
      If Not String.IsNullOrWhiteSpace(Partdesc1F) Then str.Append(Partdesc1F)
      If Not String.IsNullOrWhiteSpace(Partdesc2F) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc2F)
      End If
      If Not String.IsNullOrWhiteSpace(Partdesc3F) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc3F)
      End If
      Return str.ToString
    End Get
  End Property

  ''' <summary>
  ''' Gesamtbeschreibung Englisch (Concat part_desc1E til part_desc3E)
  ''' </summary>
  Public ReadOnly Property FullDescE As String
    Get
      ' Applies the same joining rule as FullDescD to the three English lines. Whitespace-only
      ' lines count as blank and add no break.
      Dim str As New StringBuilder()
      If Not String.IsNullOrWhiteSpace(Partdesc1E) Then str.Append(Partdesc1E)
      If Not String.IsNullOrWhiteSpace(Partdesc2E) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc2E)
      End If
      If Not String.IsNullOrWhiteSpace(Partdesc3E) Then
        If str.Length > 0 Then str.AppendLine()
        str.Append(Partdesc3E)
      End If
      Return str.ToString
    End Get
  End Property

  ''' <summary>
  ''' Caches the resolved sales tax for TaxER. OnPropertyChanged clears it when TaxCodeER changes,
  ''' so the next read looks the tax up again under the new key.
  ''' </summary>
  Private _taxER As Tax
  ''' <summary>
  ''' Zugriff auf die Finanzdaten für die Steuer beim Verkauf
  ''' </summary>
  Public ReadOnly Property TaxER As Tax
    Get
      ' Without a financial manager there is nothing to look up. Nothing is returned and the cache
      ' is left alone, so a later read retries once the manager is present.
      If Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
      If _taxER Is Nothing Then
        ' TryCast guards against a tax collection of another type. If the collection is not a
        ' Taxes, the getter returns Nothing and caches nothing.
        Dim settings As Taxes = TryCast(Manager.Application.FinancialManager.Taxes, Taxes)
        If settings Is Nothing Then Return Nothing
        ' A null TaxCodeER is passed as Guid.Empty through GetValueOrDefault. Only a lookup result
        ' that is not Nothing stays cached, so when ItemByPk returns Nothing, every later read
        ' repeats the lookup.
        _taxER = settings.ItemByPk(TaxCodeER.GetValueOrDefault)
      End If
      Return _taxER
    End Get
  End Property

  ''' <summary>
  ''' Caches the resolved purchase tax for TaxA, and OnPropertyChanged clears it when TaxCodeA
  ''' changes. It is separate from the TaxCodeAObj relation cache, although both resolve the same
  ''' key.
  ''' </summary>
  Private _taxA As Tax
  ''' <summary>
  ''' Zugriff auf die Finanzdaten für die Steuer beim Einkauf
  ''' </summary>
  Public ReadOnly Property TaxA As Tax
    Get
      ' Uses the same guards and caching rule as TaxER, but looks up the purchase tax code
      ' TaxCodeA instead of the sales code.
      If Manager?.Application?.FinancialManager Is Nothing Then Return Nothing
      If _taxA Is Nothing Then
        Dim settings As Taxes = TryCast(Manager.Application.FinancialManager.Taxes, Taxes)
        If settings Is Nothing Then Return Nothing
        _taxA = settings.ItemByPk(TaxCodeA.GetValueOrDefault)
      End If
      Return _taxA
    End Get
  End Property

  ''' <summary>
  ''' <b>Hilfsproperty</b><para/>rückgabe des Artikels als text
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property PartToString As String
    Get
      ' Gives the ToString result as a property value, in the form "PartNr - Partdesc1D".
      Return ToString()
    End Get
  End Property

  ''' <summary>
  ''' Runs after a property has changed and keeps derived prices, tax caches and manager state in
  ''' line with the new value. Writes made inside this method go through the ordinary setters, so
  ''' they come back into this method under their own property name. The two in-progress flags exist
  ''' to stop that loop.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    ' The base call comes first, so listeners hear about the original change before any dependent
    ' property is recalculated.
    MyBase.OnPropertyChanged(propertyName)
    ' Names not listed here get only the base notification. That includes the "TaxER", "Tax1",
    ' "TaxA", "Tax2" and "Name" notifications raised from inside this method, so those calls do
    ' not recurse any further.
    Select Case propertyName
      Case "TaxCodeER"
        ' Drops the cached sales tax so that TaxER and IsStatedTaxEr below use the new code and
        ' not the previous one.
        _taxER = Nothing
        OnPropertyChanged("TaxER")
        ' Tax1 returns TaxER, so listeners of Tax1 must be told as well.
        OnPropertyChanged("Tax1")
        ' A non-zero exclusive price is treated as the leading value, and the inclusive price is
        ' rederived from it. With a zero exclusive price, the inclusive price leads instead.
        ' Example at 7.7 percent: EndPriceExcl 100 gives EndPriceIncl 107.7 before
        ' SwissCommercialRound.
        If EndPriceExcl <> 0 Then
          ' The flag is set around this write, so the EndPriceIncl case does not derive
          ' EndPriceExcl again from the new inclusive price.
          If IsStatedTaxEr() Then
            calcVkInclExclInProgress = True
            EndPriceIncl = CalculateIncl(EndPriceExcl, CDec(TaxER.Pct))
            calcVkInclExclInProgress = False
          End If
        Else
          ' No flag is set around this write, so the EndPriceExcl case runs next and rederives
          ' EndPriceIncl from the rounded exclusive price. Example at 7.7 percent: EndPriceIncl
          ' 10.00 gives EndPriceExcl 9.29 (10.00 / 1.077, rounded to two places). EndPriceIncl is
          ' then recomputed from 9.29 as 10.00533 before SwissCommercialRound.
          If IsStatedTaxEr() Then EndPriceExcl = CalculateExcl(EndPriceIncl, CDec(TaxER.Pct))
        End If
      ' A user-entered exclusive price sets the flag, so the EndPriceIncl write it causes does not
      ' derive EndPriceExcl back again. Without a stated sales tax, the inclusive price is set to
      ' zero rather than kept from the old tax.
      Case "EndPriceExcl"
        If Not calcVkInclExclInProgress Then
          calcVkInclExclInProgress = True
          If IsStatedTaxEr() Then EndPriceIncl = CalculateIncl(EndPriceExcl, CDec(TaxER.Pct)) Else EndPriceIncl = 0
        End If
        ' The flag is cleared in both the outer call and the nested one. The nested call clears it
        ' before the outer call finishes, but the derived write is the outer call's last step, so
        ' no second derivation follows.
        calcVkInclExclInProgress = False
      ' Mirrors the EndPriceExcl case. A user-entered inclusive price yields the exclusive price
      ' through CalculateExcl, or zero when no sales tax can be stated.
      Case "EndPriceIncl"
        If Not calcVkInclExclInProgress Then
          calcVkInclExclInProgress = True
          If IsStatedTaxEr() Then EndPriceExcl = CalculateExcl(EndPriceIncl, CDec(TaxER.Pct)) Else EndPriceExcl = 0
        End If
        calcVkInclExclInProgress = False
      ' Purchase-side counterpart of the TaxCodeER case, using TaxA, calcExInclExclInProgress and
      ' the CpExcl/CpIncl pair. _taxA must be cleared first, otherwise TaxA would still return the
      ' tax of the previous code.
      Case "TaxCodeA"
        _taxA = Nothing
        OnPropertyChanged("TaxA")
        OnPropertyChanged("Tax2")
        ' As on the sales side, a non-zero CpExcl leads and CpIncl is rederived from it. Otherwise
        ' CpExcl is derived from CpIncl, and the CpExcl case that follows recomputes CpIncl from
        ' the rounded result.
        If CpExcl <> 0 Then
          If IsStatedTaxA() Then
            calcExInclExclInProgress = True
            CpIncl = CalculateIncl(CpExcl, CDec(TaxA.Pct))
            calcExInclExclInProgress = False
          End If
        Else
          If IsStatedTaxA() Then CpExcl = CalculateExcl(CpIncl, CDec(TaxA.Pct))
        End If
      ' The flag stops the derived CpIncl write from rederiving CpExcl. Without a stated purchase
      ' tax, CpIncl becomes zero.
      Case "CpExcl"
        If Not calcExInclExclInProgress Then
          calcExInclExclInProgress = True
          If IsStatedTaxA() Then CpIncl = CalculateIncl(CpExcl, CDec(TaxA.Pct)) Else CpIncl = 0
        End If
        ' The flag is cleared in every pass, as on the sales side. The nested clear happens after
        ' the outer call has already made its only write.
        calcExInclExclInProgress = False
      ' A user-entered CpIncl yields CpExcl with the purchase tax percentage divided out, or zero
      ' when IsStatedTaxA returns False.
      Case "CpIncl"
        If Not calcExInclExclInProgress Then
          calcExInclExclInProgress = True
          If IsStatedTaxA() Then CpExcl = CalculateExcl(CpIncl, CDec(TaxA.Pct)) Else CpExcl = 0
        End If
        calcExInclExclInProgress = False
      ' Any change of the cash-register flag resets the manager's matching part state through
      ' ResetCashRgstValidParts. DeleteReferenceData runs the same reset.
      Case "CashRegisterValid"
        Manager.ResetCashRgstValidParts()
      ' The property name is matched literally, spelling included. Renaming WeighingDeiveValid
      ' means changing this case string too, or the reset stops running.
      Case "WeighingDeiveValid"
        Manager.ResetWeighingDevValidParts()
      ' The setter raises this only on a real change. So the part is added to the application's
      ' VAT conversion list once when selected, and removed once when deselected.
      Case ("IsSelectedForConvertion")
        If IsSelectedForConvertion = True Then
          Manager.Application.ItemsForVatConvertion.Add(Me)
        Else
          Manager.Application.ItemsForVatConvertion.Remove(Me)
        End If
      ' Name and ToString are built from PartNr and Partdesc1D, so a change to either one raises
      ' Name for its listeners.
      Case "PartNr", "Partdesc1D"
        OnPropertyChanged("Name")
    End Select
  End Sub

  ''' <summary>
  ''' ist ein standardsteuer erfasst? Wenn nein: standardsteuer aus config einfügen. Gebe true zurück wenn steuer erfasst ist
  ''' </summary>
  Public Function IsStatedTaxEr() As Boolean
    ' Returns True at once when a sales tax already resolves. Otherwise it reads the default sales
    ' tax code from the application settings and looks it up by code. If the code is found, its
    ' key is written to TaxCodeER and True is returned, so later TaxER reads resolve it. A blank
    ' setting or an unknown code returns False and leaves TaxCodeER unchanged.
    If TaxER Is Nothing Then
      Dim ret = AppSettingsHelper.GetPartDefTaxCodeVK(Manager.Application.AppSettingsManager)
      If Not String.IsNullOrWhiteSpace(ret) Then
        ' DirectCast here, unlike the TryCast in TaxER, throws InvalidCastException if the
        ' financial manager's tax collection is not a Taxes.
        Dim taxcode = DirectCast(Manager.Application.FinancialManager.Taxes, Api.Financial.Taxes).FindByCode(ret)
        ' Writing TaxCodeER goes through the TaxCodeER case of OnPropertyChanged. So prices may be
        ' recalculated inside this call before it returns True.
        If taxcode Is Nothing Then Return False Else TaxCodeER = taxcode.Key
      Else
        Return False
      End If
    End If
    Return True
  End Function

  ''' <summary>
  ''' ist ein standardssteuerartikel erfasst?
  ''' </summary>
  Public Function IsStatedTaxA() As Boolean
    ' Purchase-side twin of IsStatedTaxEr. It follows the same steps with the purchase default
    ' from GetPartDefTaxCodeEK and writes the found key to TaxCodeA, which runs the TaxCodeA case
    ' of OnPropertyChanged.
    If TaxA Is Nothing Then
      Dim ret = AppSettingsHelper.GetPartDefTaxCodeEK(Manager.Application.AppSettingsManager)
      If Not String.IsNullOrWhiteSpace(ret) Then
        Dim taxcode = DirectCast(Manager.Application.FinancialManager.Taxes, Api.Financial.Taxes).FindByCode(ret)
        If taxcode Is Nothing Then Return False Else TaxCodeA = taxcode.Key
      Else
        Return False
      End If
    End If
    Return True
  End Function


  ''' <summary>
  ''' Guards the sales pair EndPriceExcl/EndPriceIncl. While it is True, the price cases in
  ''' OnPropertyChanged skip derivation, so a derived write does not bounce back into its source.
  ''' </summary>
  Private calcVkInclExclInProgress As Boolean
  ''' <summary>
  ''' Guards the purchase pair CpExcl/CpIncl. It is kept apart from the sales flag, so a running
  ''' purchase recalculation never blocks a sales one.
  ''' </summary>
  Private calcExInclExclInProgress As Boolean

  ''' <summary>
  ''' Adds pct percent to the exclusive amount and rounds the sum with SwissCommercialRound.
  ''' Example: 9.29 at 7.7 gives 9.29 / 100 * 7.7 = 0.71533 and a sum of 10.00533 before rounding.
  ''' With pct 0, the amount only goes through the rounding.
  ''' </summary>
  Private Function CalculateIncl(ByVal exclAmt As Decimal, ByVal pct As Decimal) As Decimal
    Dim value As Decimal = exclAmt / 100D * pct
    Return (exclAmt + value).SwissCommercialRound
  End Function
  ''' <summary>
  ''' Divides the percentage back out and rounds to two decimals using Math.Round's default
  ''' midpoint-to-even rule, not SwissCommercialRound. Example: 107.70 at 7.7 gives 107.70 / 1.077 =
  ''' 100.00. A pct of -100 makes the divisor zero and throws DivideByZeroException.
  ''' </summary>
  Private Function CalculateExcl(ByVal inclAmt As Decimal, ByVal pct As Decimal) As Decimal
    Return Math.Round(inclAmt / (1D + pct / 100D), 2)
  End Function

  ''' <summary>
  ''' ToString = PartNr - Bezeichnung
  ''' </summary>
  Public Overrides Function ToString() As String
    ' PartNr falls back to an empty string and & treats a Nothing description as empty, so the
    ' literal " - " always appears. Example: PartNr "4711" and Partdesc1D "Bolt" give "4711 -
    ' Bolt".
    Return Me.PartNr & " - " & Partdesc1D
  End Function

  Private _isMinAmountDiff As Boolean

  ''' <summary>
  ''' Accepts every row; this override runs no checks of its own.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Runs the same two manager resets that OnPropertyChanged runs when CashRegisterValid or
  ''' WeighingDeiveValid change. Since ret is never changed, the delete always reports success.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Dim ret As Boolean = True
    Manager.ResetCashRgstValidParts()
    Manager.ResetWeighingDevValidParts()
    Return ret
  End Function

  ''' <summary>
  ''' Writes nothing beyond the row itself and reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' <b>Name zugreif für MVC</b><para/>
  ''' Wrapperproperty auf ToString
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property Name As String Implements IVatConvertion.Name
    Get
      ' Gives the same text as ToString and PartToString. OnPropertyChanged raises Name when
      ' PartNr or Partdesc1D changes, since both feed this text.
      Return ToString()
    End Get
  End Property

  ''' <summary>
  ''' Sales tax slot of IVatConvertion. Reading returns the cached TaxER object. Assigning a Tax
  ''' writes its key to TaxCodeER, which recalculates the sales prices. Any value that is not a Tax,
  ''' including Nothing, stores Guid.Empty rather than a null key.
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public Property Tax1 As Object Implements IVatConvertion.Tax1
    Get
      Return TaxER
    End Get
    Set(value As Object)
      Dim taxItem = TryCast(value, Tax)
      TaxCodeER = If(taxItem Is Nothing, Guid.Empty, taxItem.Key)
    End Set
  End Property

  ''' <summary>
  ''' Purchase tax slot of IVatConvertion. Reading returns TaxA, and assigning a Tax writes its key
  ''' to TaxCodeA, which recalculates CpExcl/CpIncl. A value that is not a Tax stores Guid.Empty.
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public Property Tax2 As Object Implements IVatConvertion.Tax2
    Get
      Return TaxA
    End Get
    Set(value As Object)
      Dim taxItem = TryCast(value, Tax)
      TaxCodeA = If(taxItem Is Nothing, Guid.Empty, taxItem.Key)
    End Set
  End Property

  ''' <summary>
  ''' The part has only two tax codes, so this slot reads as Nothing and ignores anything written to
  ''' it.
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public Property Tax3 As Object Implements IVatConvertion.Tax3
    Get
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property

  ''' <summary>
  ''' Like Tax3, this slot has no tax code behind it: reads give Nothing and writes are discarded.
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public Property Tax4 As Object Implements IVatConvertion.Tax4
    Get
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property

  ''' <summary>
  ''' Backing field for IsSelectedForConvertion, held on the object and not in the data row. A
  ''' freshly created Part starts unselected.
  ''' </summary>
  Private _IsSelectedForConvertion As Boolean
  <Browsable(False)>
  <[ReadOnly](True)>
  Public Property IsSelectedForConvertion As Boolean Implements IVatConvertion.IsSelectedForConvertion
    Get
      Return _IsSelectedForConvertion
    End Get
    Set(ByVal Value As Boolean)
      ' Only a real change raises the notification. This keeps OnPropertyChanged from adding the
      ' part to the conversion list twice, or removing it when it was never added.
      If Not Equals(_IsSelectedForConvertion, Value) Then
        _IsSelectedForConvertion = Value
        OnPropertyChanged("IsSelectedForConvertion")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Carries out the save step of IVatConvertion by delegating to the inherited Save with False as
  ''' its argument.
  ''' </summary>
  Public Sub SaveVat() Implements IVatConvertion.SaveVat
    Me.Save(False)
  End Sub

  ''' <summary>
  ''' Non-generic comparison for APIs that sort through IComparable; it delegates to the typed
  ''' overload. Unlike that overload, it throws ArgumentException for Nothing as well as for objects
  ''' that are not a Part, because TryCast yields Nothing in both cases.
  ''' </summary>
  Public Function CompareTo(obj As Object) As Integer Implements System.IComparable.CompareTo
    Dim item = TryCast(obj, Part)
    If item Is Nothing Then
      Throw New ArgumentException("Object is not a Part")
    End If
    Return CompareTo(item)
  End Function

  Public Function CompareTo(other As Part) As Integer Implements IComparable(Of Part).CompareTo
    ' Any part compares greater than Nothing, so Nothing sorts first.
    If other Is Nothing Then Return 1
    ' When both PartNr values are non-blank, parts compare by PartNr using culture-sensitive
    ' string comparison. A blank PartNr sorts before a non-blank one, and two blank ones compare
    ' by Key. PartNr reads "" when the column is null, so it is never Nothing here.
    Dim thisBlank As Boolean = String.IsNullOrWhiteSpace(PartNr)
    Dim otherBlank As Boolean = String.IsNullOrWhiteSpace(other.PartNr)
    ' String.CompareTo compares in the current culture, character by character. So "A-10" sorts
    ' before "A-9", because 1 precedes 9; part numbers are never compared as numbers.
    If Not thisBlank AndAlso Not otherBlank Then Return PartNr.CompareTo(other.PartNr)
    ' When exactly one side is blank, this part returns -1 if it is the blank one and 1 otherwise.
    If thisBlank <> otherBlank Then Return If(thisBlank, -1, 1)
    ' When both sides are blank, the primary key breaks the tie, so parts without a number still
    ' keep a fixed relative order.
    Return Key.CompareTo(other.Key)
  End Function

  ''' <summary>
  ''' Created on first access with the part's manager and the part itself, then stored as the
  ''' "ObjectItemsToParts" relation. Later reads return that stored instance.
  ''' </summary>
  <DisplayName("Table for n parts to 1 object")>
  <Browsable(False)>
  Public ReadOnly Property ObjectItemsToParts As ObjectItemsToParts
    Get
      If GetRelObject(Of ObjectItemsToParts)("ObjectItemsToParts") Is Nothing Then
        SetRelObject("ObjectItemsToParts", New ObjectItemsToParts(Manager, Me))
      End If
      Return GetRelObject(Of ObjectItemsToParts)("ObjectItemsToParts")
    End Get
  End Property

  ''' <summary>
  ''' Primary key of the row. It has no setter here and serves as the final tie-breaker in
  ''' CompareTo.
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As Guid
    Get
      Return GetRowValue(Of Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Mandatory part number, limited to 35 characters by its metadata. It leads the sort order in
  ''' CompareTo and the ToString text, and a change raises Name.
  ''' </summary>
  <DisplayName("Artikelnummer")>
  <Description("Feld: PartNr. <caption=Artikelnummer> <fielduse=mand> <prompt=Bitte Artikelnummer eingeben...> <sort=2>")>
  <Display(Name:="Artikelnummer", ShortName:="Artikelnummer", Prompt:="Bitte Artikelnummer eingeben...", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PartNr", Usage:=Usage.Mandatory, MaxLength:=35)>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public Property PartNr As String
    Get
      Return Me.GetRowValue(Of String)("PartNr", "")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartNr", value)
    End Set
  End Property

  ''' <summary>
  ''' First German description line, read with no fallback value. It feeds ToString, Name and
  ''' FullDescD, so a change also raises Name.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 1")>
  <Description("Feld: Partdesc1D. <caption=Artikelbeschreibung 1> <fielduse=edit> <prompt=Beschreibung des Artikels> <sort=3>")>
  <Display(Name:="Artikelbeschreibung 1", ShortName:="Artikelbeschreibung 1", Prompt:="Beschreibung des Artikels", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc1D", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc1D As String
    Get
      Return GetRowValue(Of String)("Partdesc1D")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc1D", value)
    End Set
  End Property

  ''' <summary>
  ''' Second German line, joined into FullDescD only when it is not blank.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 2")>
  <Description("Feld: Partdesc2D. <caption=Artikelbeschreibung 2> <fielduse=edit> <prompt=Beschreibung des Artikels> <sort=4>")>
  <Display(Name:="Artikelbeschreibung 2", ShortName:="Artikelbeschreibung 2", Prompt:="Beschreibung des Artikels", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc2D", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc2D As String
    Get
      Return GetRowValue(Of String)("Partdesc2D")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc2D", value)
    End Set
  End Property

  ''' <summary>
  ''' Third German line, appended last in FullDescD after a line break if earlier text exists.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 3")>
  <Description("Feld: Partdesc3D. <caption=Artikelbeschreibung 3> <fielduse=edit> <prompt=Beschreibung des Artikels> <sort=5>")>
  <Display(Name:="Artikelbeschreibung 3", ShortName:="Artikelbeschreibung 3", Prompt:="Beschreibung des Artikels", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc3D", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc3D As String
    Get
      Return GetRowValue(Of String)("Partdesc3D")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc3D", value)
    End Set
  End Property

  ''' <summary>
  ''' First French line, limited to 50 characters. It starts FullDescF when it is not blank.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 1 Franz.")>
  <Description("Feld: Partdesc1F. <caption=Artikelbeschreibung 1 Franz.> <fielduse=edit> <prompt=Beschreibung des Artikels Franz.> <sort=6>")>
  <Display(Name:="Artikelbeschreibung 1 Franz.", ShortName:="Artikelbeschreibung 1 Franz.", Prompt:="Beschreibung des Artikels Franz.", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc1F", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc1F As String
    Get
      Return GetRowValue(Of String)("Partdesc1F")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc1F", value)
    End Set
  End Property

  <DisplayName("Artikelbeschreibung 2 Franz.")>
  <Description("Feld: Partdesc2F. <caption=Artikelbeschreibung 2 Franz.> <fielduse=edit> <prompt=Beschreibung des Artikels Franz.> <sort=7>")>
  <Display(Name:="Artikelbeschreibung 2 Franz.", ShortName:="Artikelbeschreibung 2 Franz.", Prompt:="Beschreibung des Artikels Franz.", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc2F", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc2F As String
    Get
      Return GetRowValue(Of String)("Partdesc2F")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc2F", value)
    End Set
  End Property

  ''' <summary>
  ''' Third French line, appended last in FullDescF.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 3 Franz.")>
  <Description("Feld: Partdesc3F. <caption=Artikelbeschreibung 3 Franz.> <fielduse=edit> <prompt=Beschreibung des Artikels Franz.> <sort=8>")>
  <Display(Name:="Artikelbeschreibung 3 Franz.", ShortName:="Artikelbeschreibung 3 Franz.", Prompt:="Beschreibung des Artikels Franz.", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc3F", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc3F As String
    Get
      Return GetRowValue(Of String)("Partdesc3F")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc3F", value)
    End Set
  End Property

  ''' <summary>
  ''' First Italian description line, 50 characters at most, read with no fallback value.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 1 Italienisch")>
  <Description("Feld: Partdesc1I. <caption=Artikelbeschreibung 1 Italienisch> <fielduse=edit> <prompt=Beschreibung des Artikels Italienisch> <sort=9>")>
  <Display(Name:="Artikelbeschreibung 1 Italienisch", ShortName:="Artikelbeschreibung 1 Italienisch", Prompt:="Beschreibung des Artikels Italienisch", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc1I", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc1I As String
    Get
      Return GetRowValue(Of String)("Partdesc1I")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc1I", value)
    End Set
  End Property

  <DisplayName("Artikelbeschreibung 2 Italienisch")>
  <Description("Feld: Partdesc2I. <caption=Artikelbeschreibung 2 Italienisch> <fielduse=edit> <prompt=Beschreibung des Artikels Italienisch> <sort=10>")>
  <Display(Name:="Artikelbeschreibung 2 Italienisch", ShortName:="Artikelbeschreibung 2 Italienisch", Prompt:="Beschreibung des Artikels Italienisch", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc2I", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc2I As String
    Get
      Return GetRowValue(Of String)("Partdesc2I")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc2I", value)
    End Set
  End Property

  <DisplayName("Artikelbeschreibung 3 Italienisch")>
  <Description("Feld: Partdesc3I. <caption=Artikelbeschreibung 3 Italienisch> <fielduse=edit> <prompt=Beschreibung des Artikels Italienisch> <sort=11>")>
  <Display(Name:="Artikelbeschreibung 3 Italienisch", ShortName:="Artikelbeschreibung 3 Italienisch", Prompt:="Beschreibung des Artikels Italienisch", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc3I", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc3I As String
    Get
      Return GetRowValue(Of String)("Partdesc3I")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc3I", value)
    End Set
  End Property

  ''' <summary>
  ''' First English line, limited to 50 characters. It starts FullDescE when it is not blank.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 1 Englisch")>
  <Description("Feld: Partdesc1E. <caption=Artikelbeschreibung 1 Englisch> <fielduse=edit> <prompt=Beschreibung des Artikels Englisch> <sort=12>")>
  <Display(Name:="Artikelbeschreibung 1 Englisch", ShortName:="Artikelbeschreibung 1 Englisch", Prompt:="Beschreibung des Artikels Englisch", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc1E", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc1E As String
    Get
      Return GetRowValue(Of String)("Partdesc1E")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc1E", value)
    End Set
  End Property

  ''' <summary>
  ''' Second English line, joined into FullDescE only when it is not blank.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 2 Englisch")>
  <Description("Feld: Partdesc2E. <caption=Artikelbeschreibung 2 Englisch> <fielduse=edit> <prompt=Beschreibung des Artikels Englisch> <sort=13>")>
  <Display(Name:="Artikelbeschreibung 2 Englisch", ShortName:="Artikelbeschreibung 2 Englisch", Prompt:="Beschreibung des Artikels Englisch", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc2E", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc2E As String
    Get
      Return GetRowValue(Of String)("Partdesc2E")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc2E", value)
    End Set
  End Property

  ''' <summary>
  ''' Third English line, appended last in FullDescE.
  ''' </summary>
  <DisplayName("Artikelbeschreibung 3 Englisch")>
  <Description("Feld: Partdesc3E. <caption=Artikelbeschreibung 3 Englisch> <fielduse=edit> <prompt=Beschreibung des Artikels Englisch> <sort=14>")>
  <Display(Name:="Artikelbeschreibung 3 Englisch", ShortName:="Artikelbeschreibung 3 Englisch", Prompt:="Beschreibung des Artikels Englisch", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Partdesc3E", Usage:=Usage.Edit, MaxLength:=50)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Partdesc3E As String
    Get
      Return GetRowValue(Of String)("Partdesc3E")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Partdesc3E", value)
    End Set
  End Property

  ''' <summary>
  ''' Long German description of up to 2000 characters. It stands apart from the three short lines
  ''' and is not part of FullDescD.
  ''' </summary>
  <DisplayName("Artikelbeschreibung Lang")>
  <Description("Feld: PartDescLongD. <caption=Artikelbeschreibung Lang> <fielduse=edit> <prompt=Beschreibung des Artikels Lang> <sort=15>")>
  <Display(Name:="Artikelbeschreibung Lang", ShortName:="Artikelbeschreibung Lang", Prompt:="Beschreibung des Artikels Lang", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PartDescLongD", Usage:=Usage.Edit, MaxLength:=2000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PartDescLongD As String
    Get
      Return GetRowValue(Of String)("PartDescLongD")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartDescLongD", value)
    End Set
  End Property

  ''' <summary>
  ''' Long French description of up to 2000 characters, independent of FullDescF.
  ''' </summary>
  <DisplayName("Artikelbeschreibung Lang Franz")>
  <Description("Feld: PartDescLongF. <caption=Artikelbeschreibung Lang Franz> <fielduse=edit> <prompt=Beschreibung des Artikels Lang Franz.> <sort=16>")>
  <Display(Name:="Artikelbeschreibung Lang Franz", ShortName:="Artikelbeschreibung Lang Franz", Prompt:="Beschreibung des Artikels Lang Franz.", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PartDescLongF", Usage:=Usage.Edit, MaxLength:=2000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PartDescLongF As String
    Get
      Return GetRowValue(Of String)("PartDescLongF")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartDescLongF", value)
    End Set
  End Property

  ''' <summary>
  ''' Long Italian description of up to 2000 characters.
  ''' </summary>
  <DisplayName("Artikelbeschreibung Lang Italienisch")>
  <Description("Feld: PartDescLongI. <caption=Artikelbeschreibung Lang Italienisch> <fielduse=edit> <prompt=Beschreibung des Artikels Lang Italienisch> <sort=17>")>
  <Display(Name:="Artikelbeschreibung Lang Italienisch", ShortName:="Artikelbeschreibung Lang Italienisch", Prompt:="Beschreibung des Artikels Lang Italienisch", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PartDescLongI", Usage:=Usage.Edit, MaxLength:=2000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PartDescLongI As String
    Get
      Return GetRowValue(Of String)("PartDescLongI")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartDescLongI", value)
    End Set
  End Property

  ''' <summary>
  ''' Long English description of up to 2000 characters, independent of FullDescE.
  ''' </summary>
  <DisplayName("Artikelbeschreibung Lang Englisch")>
  <Description("Feld: PartDescLongE. <caption=Artikelbeschreibung Lang Englisch> <fielduse=edit> <prompt=Beschreibung des Artikels Lang Englisch> <sort=18>")>
  <Display(Name:="Artikelbeschreibung Lang Englisch", ShortName:="Artikelbeschreibung Lang Englisch", Prompt:="Beschreibung des Artikels Lang Englisch", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="PartDescLongE", Usage:=Usage.Edit, MaxLength:=2000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property PartDescLongE As String
    Get
      Return GetRowValue(Of String)("PartDescLongE")
    End Get
    Set(value As String)
      SetRowValue(Of String)("PartDescLongE", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden foreign key to the part groups. Alongside the key, the setter passes "PartGrp", the
  ''' same relation name the PartGrp property uses with GetRelObject and SetRelObject.
  ''' </summary>
  <DisplayName("Key Artikelgruppe")>
  <Description("Feld: PartGrpKey. <caption=Key Artikelgruppe> <fielduse=hidden> <prompt=> <sort=19>")>
  <Display(Name:="Key Artikelgruppe", ShortName:="Key Artikelgruppe", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PartGrpKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPartGroups", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property PartGrpKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("PartGrpKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("PartGrpKey", value, "PartGrp")
    End Set
  End Property

  ''' <summary>
  ''' Shown to users instead of the raw key. On first read it is looked up in the manager's
  ''' PartGroups by Key and cached under "PartGrp". With no manager it returns Nothing without
  ''' caching, and a lookup that finds nothing is repeated on the next read.
  ''' </summary>
  <DisplayName("Key Artikelgruppe")>
  <Description("Feld: PartGrpKey. <caption=Key Artikelgruppe> <fielduse=hidden> <prompt=> <sort=19>")>
  <Display(Name:="Key Artikelgruppe", ShortName:="Key Artikelgruppe", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PartGrpKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPartGroups", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property PartGrp As PartGroup
    Get
      If GetRelObject(Of PartGroup)("PartGrp") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("PartGrp", Manager.PartGroups.FindItem("Key", PartGrpKey))
      End If
      Return GetRelObject(Of PartGroup)("PartGrp")
    End Get
  End Property

  ''' <summary>
  ''' Hidden foreign key to the storage places. Its setter names the "PartPlace" relation, the same
  ''' name the PartPlace property caches under.
  ''' </summary>
  <DisplayName("Standort")>
  <Description("Feld: PartPlaceKey. <caption=Standort> <fielduse=hidden> <prompt=> <sort=20>")>
  <Display(Name:="Standort", ShortName:="Standort", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PartPlaceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPartsPlaces", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property PartPlaceKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("PartPlaceKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("PartPlaceKey", value, "PartPlace")
    End Set
  End Property

  ''' <summary>
  ''' Resolved lazily from the manager's PartPlaces by Key and cached under "PartPlace", following
  ''' the same rules as PartGrp.
  ''' </summary>
  <DisplayName("Standort")>
  <Description("Feld: PartPlaceKey. <caption=Standort> <fielduse=hidden> <prompt=> <sort=20>")>
  <Display(Name:="Standort", ShortName:="Standort", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="PartPlaceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPartsPlaces", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property PartPlace As PartPlace
    Get
      If GetRelObject(Of PartPlace)("PartPlace") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("PartPlace", Manager.PartPlaces.FindItem("Key", PartPlaceKey))
      End If
      Return GetRelObject(Of PartPlace)("PartPlace")
    End Get
  End Property

  ''' <summary>
  ''' Falls back to True when the column is null, so a part with no stored value counts as active.
  ''' </summary>
  <DisplayName("Aktiv")>
  <Description("Feld: Active. 1 wenn Artikel aktiv <caption=Aktiv> <fielduse=edit> <prompt=Ist Artikel aktiv> <sort=21>")>
  <Display(Name:="Aktiv", Description:="1 wenn Artikel aktiv", ShortName:="Aktiv", Prompt:="Ist Artikel aktiv", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Active", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Active As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("Active", True)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("Active", value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable start date of the part; Nothing means no date is stored.
  ''' </summary>
  <DisplayName("Artikel seit")>
  <Description("Feld: ActiveFrom. <caption=Artikel seit> <fielduse=edit> <prompt=Datum von eingeben> <sort=22>")>
  <Display(Name:="Artikel seit", ShortName:="Artikel seit", Prompt:="Datum von eingeben", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ActiveFrom", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ActiveFrom As DateTime?
    Get
      Return GetRowValue(Of DateTime?)("ActiveFrom")
    End Get
    Set(value As DateTime?)
      SetRowValue(Of DateTime?)("ActiveFrom", value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable end date of the part; Nothing means no end date is stored.
  ''' </summary>
  <DisplayName("Artikel aktiv bis")>
  <Description("Feld: ActiveTill. <caption=Artikel aktiv bis> <fielduse=edit> <prompt=Bis Datum eingeben> <sort=23>")>
  <Display(Name:="Artikel aktiv bis", ShortName:="Artikel aktiv bis", Prompt:="Bis Datum eingeben", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ActiveTill", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property ActiveTill As DateTime?
    Get
      Return GetRowValue(Of DateTime?)("ActiveTill")
    End Get
    Set(value As DateTime?)
      SetRowValue(Of DateTime?)("ActiveTill", value)
    End Set
  End Property

  ''' <summary>
  ''' Stored as Single and read as 0 when the column is null.
  ''' </summary>
  <DisplayName("Volumen")>
  <Description("Feld: UnitVol. Volume of the article if valid <caption=Volumen> <fielduse=edit> <prompt=Volumen des Artikels...> <sort=24>")>
  <Display(Name:="Volumen", Description:="Volume of the article if valid", ShortName:="Volumen", Prompt:="Volumen des Artikels...", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UnitVol", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property UnitVol As Single
    Get
      Return Me.GetRowValue(Of Single)("UnitVol", 0.0F)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("UnitVol", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden foreign key to the units table. Its setter names the "SalesUnit" relation used by the
  ''' SalesUnit property.
  ''' </summary>
  <DisplayName("Verkaufseinheit")>
  <Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=25>")>
  <Display(Name:="Verkaufseinheit", Description:="Verkaufseinheit", ShortName:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property SalesUnitKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("SalesUnitKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("SalesUnitKey", value, "SalesUnit")
    End Set
  End Property

  ''' <summary>
  ''' Looked up in the application's BaseDataManager Units by Key. Each link from Manager to
  ''' BaseDataManager is checked in turn, and a missing one returns Nothing without caching.
  ''' </summary>
  <DisplayName("Verkaufseinheit")>
  <Description("Feld: SalesUnitKey. Verkaufseinheit <caption=Verkaufseinheit> <fielduse=edit> <prompt=Bitte Verkaufseinheit erfassen...> <sort=25>")>
  <Display(Name:="Verkaufseinheit", Description:="Verkaufseinheit", ShortName:="Verkaufseinheit", Prompt:="Bitte Verkaufseinheit erfassen...", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="SalesUnitKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblUnits", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property SalesUnit As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("SalesUnit") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
        SetRelObject("SalesUnit", Manager.Application.BaseDataManager.Units.FindItem("Key", SalesUnitKey))
      End If
      Return GetRelObject(Of DataRowObject)("SalesUnit")
    End Get
  End Property

  ''' <summary>
  ''' Nullable stock count; Nothing is kept distinct from zero.
  ''' </summary>
  <DisplayName("Anzahl an Lager")>
  <Description("Feld: Amount. Nbr on Stock <caption=Anzahl an Lager> <fielduse=edit> <prompt=Anzahl an Lager...> <sort=26>")>
  <Display(Name:="Anzahl an Lager", Description:="Nbr on Stock", ShortName:="Anzahl an Lager", Prompt:="Anzahl an Lager...", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Amount", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Amount As Integer?
    Get
      Return GetRowValue(Of Integer?)("Amount")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amount", value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable lower stock limit, stored as given.
  ''' </summary>
  <DisplayName("Minimum Anzahl an Lager")>
  <Description("Feld: MinAmount. Min ammount on stock <caption=Minimum Anzahl an Lager> <fielduse=edit> <prompt=Minimale Anzahl um zu bestellen..> <sort=27>")>
  <Display(Name:="Minimum Anzahl an Lager", Description:="Min ammount on stock", ShortName:="Minimum Anzahl an Lager", Prompt:="Minimale Anzahl um zu bestellen..", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="MinAmount", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property MinAmount As Integer?
    Get
      Return GetRowValue(Of Integer?)("MinAmount")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("MinAmount", value)
    End Set
  End Property

  ''' <summary>
  ''' Nullable upper stock limit, stored as given; this class does not compare it with MinAmount.
  ''' </summary>
  <DisplayName("Maximum Anzahl an Lager")>
  <Description("Feld: MaxAmount. MAx Anzahl für bestellung <caption=Maximum Anzahl an Lager> <fielduse=edit> <prompt=Maximale Anzahl um zu bestellen..> <sort=28>")>
  <Display(Name:="Maximum Anzahl an Lager", Description:="MAx Anzahl für bestellung", ShortName:="Maximum Anzahl an Lager", Prompt:="Maximale Anzahl um zu bestellen..", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="MaxAmount", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property MaxAmount As Integer?
    Get
      Return GetRowValue(Of Integer?)("MaxAmount")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("MaxAmount", value)
    End Set
  End Property

  ''' <summary>
  ''' Marked view-only and not editable in its metadata, yet it keeps a public setter, so code can
  ''' still write the value.
  ''' </summary>
  <DisplayName("Durchschn. Anzahl an Lager")>
  <Description("Feld: AVRAmount. Average Ammount calculated <caption=Durchschn. Anzahl an Lager> <fielduse=view> <prompt=Durchschntl. Anzahl an Lager..> <sort=29>")>
  <Display(Name:="Durchschn. Anzahl an Lager", Description:="Average Ammount calculated", ShortName:="Durchschn. Anzahl an Lager", Prompt:="Durchschntl. Anzahl an Lager..", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="AVRAmount", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public Property AVRAmount As Integer?
    Get
      Return GetRowValue(Of Integer?)("AVRAmount")
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("AVRAmount", value)
    End Set
  End Property

  ''' <summary>
  ''' Decimal that reads as 0 when the column is null. Writing it runs the EndPriceIncl case of
  ''' OnPropertyChanged, which derives EndPriceExcl.
  ''' </summary>
  <DisplayName("Verkaufspreis inkl.")>
  <Description("Feld: EndPriceIncl. Sales price incl VAT <caption=Verkaufspreis inkl.> <fielduse=edit> <prompt=Bitte Verkaufspreis inkl. MwSt erfassen..> <sort=30>")>
  <Display(Name:="Verkaufspreis inkl.", Description:="Sales price incl VAT", ShortName:="Verkaufspreis inkl.", Prompt:="Bitte Verkaufspreis inkl. MwSt erfassen..", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="EndPriceIncl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property EndPriceIncl As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("EndPriceIncl", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("EndPriceIncl", value)
    End Set
  End Property

  ''' <summary>
  ''' Decimal that reads as 0 when the column is null. Writing it derives EndPriceIncl, and when it
  ''' is non-zero it is the leading price after a sales tax change.
  ''' </summary>
  <DisplayName("Verkaufspreis exkl.")>
  <Description("Feld: EndPriceExcl. Sales price excl. VAT <caption=Verkaufspreis exkl.> <fielduse=edit> <prompt=Bitte Verkaufspreis exkl. MwSt erfassen..> <sort=31>")>
  <Display(Name:="Verkaufspreis exkl.", Description:="Sales price excl. VAT", ShortName:="Verkaufspreis exkl.", Prompt:="Bitte Verkaufspreis exkl. MwSt erfassen..", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="EndPriceExcl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property EndPriceExcl As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("EndPriceExcl", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("EndPriceExcl", value)
    End Set
  End Property

  ''' <summary>
  ''' Boolean that reads as False when the column is null.
  ''' </summary>
  <DisplayName("1=Rabattfähig")>
  <Description("Feld: DiscountYN. 0=Rabattfähig; 1= nicht Rabattfähig Sales price 1 <caption=1=Rabattfähig> <fielduse=edit> <prompt=..> <sort=32>")>
  <Display(Name:="1=Rabattfähig", Description:="0=Rabattfähig; 1= nicht Rabattfähig Sales price 1", ShortName:="1=Rabattfähig", Prompt:="..", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DiscountYN", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DiscountYN As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("DiscountYN", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("DiscountYN", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden sales tax key. Writing it clears the _taxER cache and recalculates the sales prices
  ''' through OnPropertyChanged. The setter ties it to the "TaxCodeERObj" relation, not to the
  ''' _taxER field.
  ''' </summary>
  <DisplayName("MwSt. Verkauf")>
  <Description("Feld: TaxCodeER. VAT Code income Sales price   Sollte via dropdown aus tabelle geladen werden <caption=MwSt. Verkauf> <fielduse=dd> <prompt=Merwertsteuercode> <sort=33>")>
  <Display(Name:="MwSt. Verkauf", Description:="VAT Code income Sales price  Sollte via dropdown aus tabelle geladen werden", ShortName:="MwSt. Verkauf", Prompt:="Merwertsteuercode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="TaxCodeER", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property TaxCodeER As Guid?
    Get
      Return GetRowValue(Of Guid?)("TaxCodeER")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("TaxCodeER", value, "TaxCodeERObj")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by FindItem on the financial manager's Taxes and cached as a relation, separately
  ''' from TaxER. Both follow TaxCodeER, but through different caches.
  ''' </summary>
  <DisplayName("MwSt. Verkauf")>
  <Description("Feld: TaxCodeER. VAT Code income Sales price   Sollte via dropdown aus tabelle geladen werden <caption=MwSt. Verkauf> <fielduse=dd> <prompt=Merwertsteuercode> <sort=33>")>
  <Display(Name:="MwSt. Verkauf", Description:="VAT Code income Sales price  Sollte via dropdown aus tabelle geladen werden", ShortName:="MwSt. Verkauf", Prompt:="Merwertsteuercode", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TaxCodeER", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property TaxCodeERObj As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("TaxCodeERObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("TaxCodeERObj", Manager.Application.FinancialManager.Taxes.FindItem("Key", TaxCodeER))
      End If
      Return GetRelObject(Of DataRowObject)("TaxCodeERObj")
    End Get
  End Property

  ''' <summary>
  ''' Hidden purchase tax key. Writing it clears _taxA and recalculates CpExcl/CpIncl through
  ''' OnPropertyChanged. Its setter names the "TaxCodeAObj" relation.
  ''' </summary>
  <DisplayName("MwSt. Einkauf")>
  <Description("Feld: TaxCodeA. VAT Code purchase   Sollte via dropdown aus tabelle geladen werden <caption=MwSt. Einkauf> <fielduse=dd> <prompt=Merwertsteuercode für Einkauf> <sort=34>")>
  <Display(Name:="MwSt. Einkauf", Description:="VAT Code purchase  Sollte via dropdown aus tabelle geladen werden", ShortName:="MwSt. Einkauf", Prompt:="Merwertsteuercode für Einkauf", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="TaxCodeA", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property TaxCodeA As Guid?
    Get
      Return GetRowValue(Of Guid?)("TaxCodeA")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("TaxCodeA", value, "TaxCodeAObj")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by Key from the financial manager's Taxes and cached as a relation, separately from
  ''' the _taxA cache behind TaxA.
  ''' </summary>
  <DisplayName("MwSt. Einkauf")>
  <Description("Feld: TaxCodeA. VAT Code purchase   Sollte via dropdown aus tabelle geladen werden <caption=MwSt. Einkauf> <fielduse=dd> <prompt=Merwertsteuercode für Einkauf> <sort=34>")>
  <Display(Name:="MwSt. Einkauf", Description:="VAT Code purchase  Sollte via dropdown aus tabelle geladen werden", ShortName:="MwSt. Einkauf", Prompt:="Merwertsteuercode für Einkauf", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TaxCodeA", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTaxes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property TaxCodeAObj As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("TaxCodeAObj") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("TaxCodeAObj", Manager.Application.FinancialManager.Taxes.FindItem("Key", TaxCodeA))
      End If
      Return GetRelObject(Of DataRowObject)("TaxCodeAObj")
    End Get
  End Property

  ''' <summary>
  ''' Decimal that reads as 0 when the column is null. Writing it derives CpExcl through the CpIncl
  ''' case of OnPropertyChanged.
  ''' </summary>
  <DisplayName("Einkaufspreis incl.")>
  <Description("Feld: CpIncl. purchase price incl. VAT <caption=Einkaufspreis incl.> <fielduse=edit> <prompt=Bitte Einkaufspreis inkl. MwSt erfassen..> <sort=35>")>
  <Display(Name:="Einkaufspreis incl.", Description:="purchase price incl. VAT", ShortName:="Einkaufspreis incl.", Prompt:="Bitte Einkaufspreis inkl. MwSt erfassen..", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CpIncl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CpIncl As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("CpIncl", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("CpIncl", value)
    End Set
  End Property

  ''' <summary>
  ''' Decimal that reads as 0 when the column is null. Writing it derives CpIncl, and when it is
  ''' non-zero it is the leading purchase price after a TaxCodeA change.
  ''' </summary>
  <DisplayName("Einkaufspreis exkl.")>
  <Description("Feld: CpExcl. purchase price excl. VAT <caption=Einkaufspreis exkl.> <fielduse=edit> <prompt=Bitte Einkaufspreis exkl. MwSt. erfassen..> <sort=36>")>
  <Display(Name:="Einkaufspreis exkl.", Description:="purchase price excl. VAT", ShortName:="Einkaufspreis exkl.", Prompt:="Bitte Einkaufspreis exkl. MwSt. erfassen..", Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CpExcl", Usage:=Usage.Edit, MaxLength:=19)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CpExcl As Decimal
    Get
      Return Me.GetRowValue(Of Decimal)("CpExcl", 0D)
    End Get
    Set(value As Decimal)
      SetRowValue(Of Decimal)("CpExcl", value)
    End Set
  End Property

  ''' <summary>
  ''' EAN code as text of up to 25 characters, stored exactly as given.
  ''' </summary>
  <DisplayName("EAN Code")>
  <Description("Feld: EANCode. EAN Code <caption=EAN Code> <fielduse=edit> <prompt=Bitte EAN Code erfassen..> <sort=37>")>
  <Display(Name:="EAN Code", Description:="EAN Code", ShortName:="EAN Code", Prompt:="Bitte EAN Code erfassen..", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="EANCode", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property EANCode As String
    Get
      Return GetRowValue(Of String)("EANCode")
    End Get
    Set(value As String)
      SetRowValue(Of String)("EANCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Barcode text of up to 25 characters, stored exactly as given.
  ''' </summary>
  <DisplayName("Barcode")>
  <Description("Feld: BARCode. Barcode <caption=Barcode> <fielduse=edit> <prompt=Barcode des artikels..> <sort=38>")>
  <Display(Name:="Barcode", Description:="Barcode", ShortName:="Barcode", Prompt:="Barcode des artikels..", Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="BARCode", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public Property BARCode As String
    Get
      Return GetRowValue(Of String)("BARCode")
    End Get
    Set(value As String)
      SetRowValue(Of String)("BARCode", value)
    End Set
  End Property

  ''' <summary>
  ''' Text foreign key that refers to the Code column of its target table rather than to a Guid key.
  ''' Its setter names the "VEVA" relation.
  ''' </summary>
  <DisplayName("VeVa Nummer")>
  <Description("Feld: VEVANr. <caption=VeVa Nummer> <fielduse=edit> <prompt=VEV Nummer eingeben> <sort=39>")>
  <Display(Name:="VeVa Nummer", ShortName:="VeVa Nummer", Prompt:="VEV Nummer eingeben", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="VEVANr", Usage:=Usage.Edit, MaxLength:=25, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblVeVaCodes", PkFieldName:="Code")>
  <Editable(False)>
  <Browsable(False)>
  Public Property VEVANr As String
    Get
      Return GetRowValue(Of String)("VEVANr")
    End Get
    Set(value As String)
      Me.SetRowValue(Of String)("VEVANr", value, "VEVA")
    End Set
  End Property

  ''' <summary>
  ''' Looked up in the manager's VeVaCodes by the "Code" field rather than by Key, then cached under
  ''' "VEVA".
  ''' </summary>
  <DisplayName("VeVa Nummer")>
  <Description("Feld: VEVANr. <caption=VeVa Nummer> <fielduse=edit> <prompt=VEV Nummer eingeben> <sort=39>")>
  <Display(Name:="VeVa Nummer", ShortName:="VeVa Nummer", Prompt:="VEV Nummer eingeben", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="VEVANr", Usage:=Usage.Edit, MaxLength:=25, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblVeVaCodes", PkFieldName:="Code")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property VEVA As VeVaCode
    Get
      If GetRelObject(Of VeVaCode)("VEVA") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        SetRelObject("VEVA", Manager.VeVaCodes.FindItem("Code", VEVANr))
      End If
      Return GetRelObject(Of VeVaCode)("VEVA")
    End Get
  End Property

  ''' <summary>
  ''' Hidden foreign key to the accounts table. Its setter names the "IncomeAcc" relation.
  ''' </summary>
  <DisplayName("Erlöskonto")>
  <Description("Feld: IncomeAccKey. account nbr for debit invoice   , sollte auf Kontotabelle übernommen werden <caption=Erlöskonto> <fielduse=dd> <prompt=Bitte Erlöskonto auswählen..> <sort=40>")>
  <Display(Name:="Erlöskonto", Description:="account nbr for debit invoice  , sollte auf Kontotabelle übernommen werden", ShortName:="Erlöskonto", Prompt:="Bitte Erlöskonto auswählen..", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="IncomeAccKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property IncomeAccKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("IncomeAccKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("IncomeAccKey", value, "IncomeAcc")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by Key from the financial manager's Accounts, with each link of the manager chain
  ''' checked for Nothing before the lookup.
  ''' </summary>
  <DisplayName("Erlöskonto")>
  <Description("Feld: IncomeAccKey. account nbr for debit invoice   , sollte auf Kontotabelle übernommen werden <caption=Erlöskonto> <fielduse=dd> <prompt=Bitte Erlöskonto auswählen..> <sort=40>")>
  <Display(Name:="Erlöskonto", Description:="account nbr for debit invoice  , sollte auf Kontotabelle übernommen werden", ShortName:="Erlöskonto", Prompt:="Bitte Erlöskonto auswählen..", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IncomeAccKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property IncomeAcc As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("IncomeAcc") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("IncomeAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", IncomeAccKey))
      End If
      Return GetRelObject(Of DataRowObject)("IncomeAcc")
    End Get
  End Property

  ''' <summary>
  ''' Hidden foreign key to the accounts table. Its setter names the "ExpenseAcc" relation.
  ''' </summary>
  <DisplayName("Aufwandskonto")>
  <Description("Feld: ExpenseAccKey. account nbr for credit invoice   , sollte auf Kontotabelle übernommen werden <caption=Aufwandskonto> <fielduse=dd> <prompt=Bitte Einkaufskonto auswählen..> <sort=41>")>
  <Display(Name:="Aufwandskonto", Description:="account nbr for credit invoice  , sollte auf Kontotabelle übernommen werden", ShortName:="Aufwandskonto", Prompt:="Bitte Einkaufskonto auswählen..", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ExpenseAccKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ExpenseAccKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ExpenseAccKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("ExpenseAccKey", value, "ExpenseAcc")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by Key from the same Accounts collection as IncomeAcc and cached under "ExpenseAcc".
  ''' </summary>
  <DisplayName("Aufwandskonto")>
  <Description("Feld: ExpenseAccKey. account nbr for credit invoice   , sollte auf Kontotabelle übernommen werden <caption=Aufwandskonto> <fielduse=dd> <prompt=Bitte Einkaufskonto auswählen..> <sort=41>")>
  <Display(Name:="Aufwandskonto", Description:="account nbr for credit invoice  , sollte auf Kontotabelle übernommen werden", ShortName:="Aufwandskonto", Prompt:="Bitte Einkaufskonto auswählen..", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ExpenseAccKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ExpenseAcc As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("ExpenseAcc") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("ExpenseAcc", Manager.Application.FinancialManager.Accounts.FindItem("Key", ExpenseAccKey))
      End If
      Return GetRelObject(Of DataRowObject)("ExpenseAcc")
    End Get
  End Property

  ''' <summary>
  ''' Hidden foreign key that, like the income and expense keys, points at the accounts table. Its
  ''' setter names the "CostCenter" relation.
  ''' </summary>
  <DisplayName("Kostenstelle")>
  <Description("Feld: CostCenterKey. account nbr for cost center   , sollte auf Kontotabelle übernommen werden <caption=Kostenstelle> <fielduse=dd> <prompt=Bitte Kostenstelle auswählen..> <sort=42>")>
  <Display(Name:="Kostenstelle", Description:="account nbr for cost center  , sollte auf Kontotabelle übernommen werden", ShortName:="Kostenstelle", Prompt:="Bitte Kostenstelle auswählen..", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property CostCenterKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("CostCenterKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("CostCenterKey", value, "CostCenter")
    End Set
  End Property

  ''' <summary>
  ''' Looked up in the financial manager's Accounts collection, not in a separate cost center
  ''' collection, and cached under "CostCenter".
  ''' </summary>
  <DisplayName("Kostenstelle")>
  <Description("Feld: CostCenterKey. account nbr for cost center   , sollte auf Kontotabelle übernommen werden <caption=Kostenstelle> <fielduse=dd> <prompt=Bitte Kostenstelle auswählen..> <sort=42>")>
  <Display(Name:="Kostenstelle", Description:="account nbr for cost center  , sollte auf Kontotabelle übernommen werden", ShortName:="Kostenstelle", Prompt:="Bitte Kostenstelle auswählen..", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CostCenterKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property CostCenter As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("CostCenter") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("CostCenter", Manager.Application.FinancialManager.Accounts.FindItem("Key", CostCenterKey))
      End If
      Return GetRelObject(Of DataRowObject)("CostCenter")
    End Get
  End Property

  ''' <summary>
  ''' Hidden foreign key to the accounts table. Its setter names the "ProfitCenter" relation.
  ''' </summary>
  <DisplayName("Kostenträger")>
  <Description("Feld: ProfitCenterKey. account nbr for Proficenter   , sollte auf Kontotabelle übernommen werden <caption=Kostenträger> <fielduse=dd> <prompt=Bitte Kostenträger auswählen..> <sort=43>")>
  <Display(Name:="Kostenträger", Description:="account nbr for Proficenter  , sollte auf Kontotabelle übernommen werden", ShortName:="Kostenträger", Prompt:="Bitte Kostenträger auswählen..", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property ProfitCenterKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("ProfitCenterKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("ProfitCenterKey", value, "ProfitCenter")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by Key from the financial manager's Accounts and cached under "ProfitCenter", with
  ''' the same Nothing checks as the other account relations.
  ''' </summary>
  <DisplayName("Kostenträger")>
  <Description("Feld: ProfitCenterKey. account nbr for Proficenter   , sollte auf Kontotabelle übernommen werden <caption=Kostenträger> <fielduse=dd> <prompt=Bitte Kostenträger auswählen..> <sort=43>")>
  <Display(Name:="Kostenträger", Description:="account nbr for Proficenter  , sollte auf Kontotabelle übernommen werden", ShortName:="Kostenträger", Prompt:="Bitte Kostenträger auswählen..", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="ProfitCenterKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAccounts", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property ProfitCenter As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("ProfitCenter") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.FinancialManager Is Nothing Then Return Nothing
        SetRelObject("ProfitCenter", Manager.Application.FinancialManager.Accounts.FindItem("Key", ProfitCenterKey))
      End If
      Return GetRelObject(Of DataRowObject)("ProfitCenter")
    End Get
  End Property

  ''' <summary>
  ''' Free-text remarks of up to 2000 characters.
  ''' </summary>
  <DisplayName("Bemerkungen")>
  <Description("Feld: Desc. Decription or nitces <caption=Bemerkungen> <fielduse=edit> <prompt=Bemerkungen oder Notizen...> <sort=44>")>
  <Display(Name:="Bemerkungen", Description:="Decription or nitces", ShortName:="Bemerkungen", Prompt:="Bemerkungen oder Notizen...", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Desc", Usage:=Usage.Edit, MaxLength:=2000)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Desc As String
    Get
      Return GetRowValue(Of String)("Desc")
    End Get
    Set(value As String)
      SetRowValue(Of String)("Desc", value)
    End Set
  End Property

  ''' <summary>
  ''' Picture held as raw bytes and stored exactly as given.
  ''' </summary>
  <DisplayName("Bild")>
  <Description("Feld: Picture. Picture of article   , sollte über Auswahlbutton ausgewält werden können <caption=Bild> <fielduse=edit> <prompt=Auswahl eines Bildes...> <sort=45>")>
  <Display(Name:="Bild", Description:="Picture of article  , sollte über Auswahlbutton ausgewält werden können", ShortName:="Bild", Prompt:="Auswahl eines Bildes...", Order:=45, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Picture", Usage:=Usage.Edit, MaxLength:=-1)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Picture As Byte()
    Get
      Return GetRowValue(Of Byte())("Picture")
    End Get
    Set(value As Byte())
      SetRowValue(Of Byte())("Picture", value)
    End Set
  End Property

  ''' <summary>
  ''' Hidden foreign key to the addresses table. Its setter names the "DefSupplier" relation.
  ''' </summary>
  <DisplayName("Standardlieferant")>
  <Description("Feld: DefSupplierKey. Standardlieferant aus Adressen <caption=Standardlieferant> <fielduse=dd> <prompt=> <sort=46>")>
  <Display(Name:="Standardlieferant", Description:="Standardlieferant aus Adressen", ShortName:="Standardlieferant", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="DefSupplierKey", Usage:=Usage.DropDown, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property DefSupplierKey As Guid?
    Get
      Return GetRowValue(Of Guid?)("DefSupplierKey")
    End Get
    Set(value As Guid?)
      Me.SetRowValue(Of Guid?)("DefSupplierKey", value, "DefSupplier")
    End Set
  End Property

  ''' <summary>
  ''' Resolved by Key from the application's AddressManager Addresses rather than from a manager of
  ''' this part. It returns Nothing when any link of that chain is missing.
  ''' </summary>
  <DisplayName("Standardlieferant")>
  <Description("Feld: DefSupplierKey. Standardlieferant aus Adressen <caption=Standardlieferant> <fielduse=dd> <prompt=> <sort=46>")>
  <Display(Name:="Standardlieferant", Description:="Standardlieferant aus Adressen", ShortName:="Standardlieferant", Order:=46, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DefSupplierKey", Usage:=Usage.DropDown, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DefSupplier As DataRowObject
    Get
      If GetRelObject(Of DataRowObject)("DefSupplier") Is Nothing Then
        If Manager Is Nothing Then Return Nothing
        If Manager.Application Is Nothing Then Return Nothing
        If Manager.Application.AddressManager Is Nothing Then Return Nothing
        SetRelObject("DefSupplier", Manager.Application.AddressManager.Addresses.FindItem("Key", DefSupplierKey))
      End If
      Return GetRelObject(Of DataRowObject)("DefSupplier")
    End Get
  End Property

  ''' <summary>
  ''' Boolean that reads as False when the column is null.
  ''' </summary>
  <DisplayName("Lagerführung")>
  <Description("Feld: Stock. Lagerführung J/N <caption=Lagerführung> <fielduse=edit> <prompt=> <sort=47>")>
  <Display(Name:="Lagerführung", Description:="Lagerführung J/N", ShortName:="Lagerführung", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="Stock", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property Stock As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("Stock", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("Stock", value)
    End Set
  End Property

  ''' <summary>
  ''' Reads as False when the column is null. A change resets the manager's cash-register part state
  ''' through OnPropertyChanged.
  ''' </summary>
  <DisplayName("Kassenartikel")>
  <Description("Feld: CashRegisterValid. Kassenartikel <caption=Kassenartikel> <fielduse=edit> <prompt=für Barkasse verfügbar> <sort=48>")>
  <Display(Name:="Kassenartikel", Description:="Kassenartikel", ShortName:="Kassenartikel", Prompt:="für Barkasse verfügbar", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CashRegisterValid", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property CashRegisterValid As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("CashRegisterValid", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("CashRegisterValid", value)
    End Set
  End Property

  ''' <summary>
  ''' Boolean that reads as False when the column is null.
  ''' </summary>
  <DisplayName("Runden auf Einheit")>
  <Description("Feld: UnitRounding. Runden auf Einheit <caption=Runden auf Einheit> <fielduse=edit> <prompt=Runden auf Einheit> <sort=49>")>
  <Display(Name:="Runden auf Einheit", Description:="Runden auf Einheit", ShortName:="Runden auf Einheit", Prompt:="Runden auf Einheit", Order:=49, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UnitRounding", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property UnitRounding As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("UnitRounding", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("UnitRounding", value)
    End Set
  End Property

  ''' <summary>
  ''' Reads as False when the column is null. A change resets the manager's weighing-device part
  ''' state through OnPropertyChanged.
  ''' </summary>
  <DisplayName("Waagartikel")>
  <Description("Feld: WeighingDeiveValid. Waagartikel <caption=Waagartikel> <fielduse=edit> <prompt=für Waagen verfügbar> <sort=50>")>
  <Display(Name:="Waagartikel", Description:="Waagartikel", ShortName:="Waagartikel", Prompt:="für Waagen verfügbar", Order:=50, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="WeighingDeiveValid", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property WeighingDeiveValid As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("WeighingDeiveValid", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("WeighingDeiveValid", value)
    End Set
  End Property

  ''' <summary>
  ''' Rounding flag for the weighing device, kept separate from UnitRounding; it reads as False when
  ''' the column is null.
  ''' </summary>
  <DisplayName("Runden auf Einheit (Waage)")>
  <Description("Feld: UnitRoundingWD. Runden auf Einheit <caption=Runden auf Einheit (Waage)> <fielduse=edit> <prompt=Runden auf Einheit (Waage)> <sort=51>")>
  <Display(Name:="Runden auf Einheit (Waage)", Description:="Runden auf Einheit", ShortName:="Runden auf Einheit (Waage)", Prompt:="Runden auf Einheit (Waage)", Order:=51, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UnitRoundingWD", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property UnitRoundingWD As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("UnitRoundingWD", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("UnitRoundingWD", value)
    End Set
  End Property

  ''' <summary>
  ''' Boolean that reads as False when the column is null.
  ''' </summary>
  <DisplayName("Ist Vorlage")>
  <Description("Feld: IsTemplate. Is a template artikel <caption=Ist Vorlage> <fielduse=edit> <prompt=> <sort=52>")>
  <Display(Name:="Ist Vorlage", Description:="Is a template artikel", ShortName:="Ist Vorlage", Order:=52, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="IsTemplate", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public Property IsTemplate As Boolean
    Get
      Return Me.GetRowValue(Of Boolean)("IsTemplate", False)
    End Get
    Set(value As Boolean)
      SetRowValue(Of Boolean)("IsTemplate", value)
    End Set
  End Property

  ''' <summary>
  ''' Read-only in this class; the value is written to the row elsewhere. A null column gives a
  ''' fixed fallback DateTime instead of an exception.
  ''' </summary>
  <DisplayName("Erfassungsdatum")>
  <Description("Feld: DateEdited. <caption=Erfassungsdatum> <fielduse=view> <prompt=Erfasser> <sort=54>")>
  <Display(Name:="Erfassungsdatum", ShortName:="Erfassungsdatum", Prompt:="Erfasser", Order:=54, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As DateTime
    Get
      Return Me.GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ''' <summary>
  ''' Read-only here, and it falls back to "sys" when the column is null.
  ''' </summary>
  <DisplayName("Erfasser")>
  <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=55>")>
  <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=55, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
  <Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      Return Me.GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Returns the same object as Manager; the attribute only warns callers at compile time.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property PartsManager As PartsManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the instance itself, so a property path that ends in Myself yields the whole Part
  ''' rather than one of its values.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As Part
    Get
      Return Me
    End Get
  End Property
End Class
