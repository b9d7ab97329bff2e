' Maps two link tables onto row objects and their collections owned by an AddressManager: one
' table ties addresses to marketing codes, the other ties addresses to price lists. Each row class
' reads and writes its columns through GetRowValue and SetRowValue. On first access it turns a
' foreign-key Guid into the related object by searching the manager's Addresses or MarketingCodes,
' or the application's PricingManager.PriceLists, and caches that object with SetRelObject. A
' table class can be built around a parent address or marketing code, which becomes a key filter
' plus a stored parent object. InsertItemCore then stamps that parent's key onto every inserted
' row before the base insert, so new rows match the filter the table was loaded with.
Imports Api.Financial
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Row type for one address-to-marketing-code link. The class attributes name the database table
''' and the data table, select ConflictOption.OverwriteChanges and filtering on the server;
''' AdrToMktgs below carries the same attributes for its collection.
''' </summary>
<System.ComponentModel.DisplayName("Adressen zu MKTG Code")>
<System.ComponentModel.Description("Tabelle: tblAdrToMktg. Coding of adresses to marketingcodes")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrToMktg", DataTableName:="AdrToMktg",
                     ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrToMktg
    Inherits DataRowObject(Of AddressManager)

    ''' <summary>
    ''' Returns whatever UserEdited reads, whose getter passes "sys" as its fallback argument, so
    ''' the text names the last editor and says nothing about the address or code being linked.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return UserEdited
    End Function


    Protected Overrides Function Validating() As Boolean
        Dim isValid As Boolean = True

        ' Checks the resolved object, not MktgCodeKey, so this goes through the MktgCode getter's
        ' lookup. When nothing is cached and Manager is Nothing, that getter returns Nothing and
        ' the row fails validation even though a key is set.
        If Me.MktgCode Is Nothing Then
            Me.SetColumnError(AddressStrings.ErrorCodeCanNotBeEmpty, NameOf(Me.MktgCode))
            isValid = False
        End If

        Return isValid
    End Function


    ''' <summary>
    ''' A link row has no dependent data of its own, so there is nothing to delete and True lets the
    ''' base delete proceed.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' As with deletion, no dependent data needs saving; True signals success to the base save.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Primary key column, exposed read-only; the attributes hide it from grids, search and
    ''' filters, and no code in this class assigns it.
    ''' </summary>
    <System.ComponentModel.DisplayName("Key")>
    <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property


    ''' <summary>
    ''' The raw foreign key and the Adr object below both map to the AdrKey field. This Guid is
    ''' hidden and not editable, while Adr carries display order 2 and is the browsable, editable
    ''' one.
    ''' </summary>
    <System.ComponentModel.DisplayName("Adresse")>
    <System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property AdrKey As Guid
        Get
            Return Me.GetRowValue(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            ' The third argument is the relation name "Adr", the same name the Adr getter caches
            ' its looked-up object under, tying this column to that cached object.
            Me.SetRowValue(Of Guid)("AdrKey", value, "Adr")
        End Set
    End Property


    <System.ComponentModel.DisplayName("Adresse")>
    <System.ComponentModel.Description("Feld: AdrKey. <caption=Adresse> <fielduse=hidden> <prompt=> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Adresse", ShortName:="Adresse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="AdrKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property Adr As Address
        Get
            ' Lazy lookup: the manager's Addresses table is searched by AdrKey only while no
            ' related object is cached. A hit is stored with SetRelObject and later calls return
            ' it without searching; a Nothing result leaves the cache empty, so the search repeats
            ' on the next call.
            If Me.GetRelObject(Of Address)("Adr") Is Nothing Then
                ' Without a manager there is no table to search, so the property yields Nothing
                ' and caches nothing.
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("Adr", Manager.Addresses.FindItem("Key", Me.AdrKey))  ' vorhandenes Objekt drunter hängen!
            End If
            Return Me.GetRelObject(Of Address)("Adr")
        End Get
    End Property


    ''' <summary>
    ''' Hidden, non-editable foreign key behind the MktgCode object; both members share the same
    ''' field metadata, and only the object property is browsable with display order 3.
    ''' </summary>
    <System.ComponentModel.DisplayName("Marketingcode")>
    <System.ComponentModel.Description("Feld: MktgCode. <caption=Marketingcode> <fielduse=hidden> <prompt=> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Marketingcode", ShortName:="Marketingcode", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="MktgCode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblMarketingCodes", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property MktgCodeKey As Guid
        Get
            Return Me.GetRowValue(Of Guid)("MktgCodeKey")
        End Get
        Set(value As Guid)
            ' Passes the relation name "MktgCode", matching the name the MktgCode getter caches
            ' under.
            Me.SetRowValue(Of Guid)("MktgCodeKey", value, "MktgCode")
        End Set
    End Property


    <System.ComponentModel.DisplayName("Marketingcode")>
    <System.ComponentModel.Description("Feld: MktgCode. <caption=Marketingcode> <fielduse=hidden> <prompt=> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Marketingcode", ShortName:="Marketingcode", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="MktgCode", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblMarketingCodes", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property MktgCode As MarketingCode
        Get
            ' Same lazy pattern as Adr, searching Manager.MarketingCodes by MktgCodeKey.
            ' Validating depends on this getter, so a missing manager or an unmatched key surfaces
            ' as a column error on MktgCode.
            If Me.GetRelObject(Of MarketingCode)("MktgCode") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("MktgCode", Manager.MarketingCodes.FindItem("Key", Me.MktgCodeKey))  ' vorhandenes Objekt drunter hängen!
            End If
            Return Me.GetRelObject(Of MarketingCode)("MktgCode")
        End Get
    End Property


    <System.ComponentModel.DisplayName("Aenderungsdatum")>
    <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=5>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum",
                                                   Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="DateEdited", Usage:=Usage.View)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only view column that nothing here writes; the getter hands GetRowValue 1
            ' January 1900 as its second argument.
            Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    <System.ComponentModel.DisplayName("Erfasser")>
    <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=6>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser",
                                                   Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only view column limited to 25 characters by its metadata; "sys" is the second
            ' argument given to GetRowValue.
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property


    ''' <summary>
    ''' Kept for older callers; it returns exactly Manager, and the Obsolete attribute's False flag
    ''' makes its use a compiler warning rather than an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Me.Manager
        End Get
    End Property


    ''' <summary>
    ''' Returns the row itself as a browsable, read-only property, so a bound grid or editor can
    ''' reach the whole object through an ordinary column.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself As AdrToMktg
        Get
            Return Me
        End Get
    End Property

End Class


''' <summary>
''' Collection of AdrToMktg rows tied to an AddressManager. The constructors choose between a full
''' load, an unloaded table, a filter and sort, a row-supplying delegate, or a parent address or
''' marketing code.
''' </summary>
<System.ComponentModel.DisplayName("Adressen zu MKTG Code")>
<System.ComponentModel.Description("Tabelle: tblAdrToMktg. Coding of adresses to marketingcodes")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrToMktg", DataTableName:="AdrToMktg",
                     ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrToMktgs
    Inherits Gallanix.Dal.Table(Of AdrToMktg, AddressManager)

    ''' <summary>
    ''' Plain constructor; loading behaviour is left entirely to the base table.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager)
        MyBase.New(manager)
    End Sub


    ''' <summary>
    ''' noLoadData is handed straight to the base, which decides whether rows are fetched at
    ''' construction.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub


    ''' <summary>
    ''' Passes Nothing in the base's list-delegate slot, which the getList overloads fill, and
    ''' supplies a filter and sort instead.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub


    ''' <summary>
    ''' Same as the filtered constructor above, with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub


    ''' <summary>
    ''' Takes rows from a delegate instead of a filter, together with a sort and a source table of
    ''' the same type.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, getList As Func(Of IEnumerable(Of AdrToMktg)), ByVal sort As String, ByVal sourceList As AdrToMktgs)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub


    ''' <summary>
    ''' Delegate-based variant with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of AdrToMktg)), ByVal sourceList As AdrToMktgs)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    ''' <summary>
    ''' Builds the filter text from the address key, e.g. "([AdrKey] = 'hex-guid')" with the Guid in
    ''' its hyphenated form. The address must not be Nothing, since address.Key is read before
    ''' anything else.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal address As Address)
        MyBase.New(manager, Nothing, "([AdrKey] = '" + address.Key.ToString + "')", "")
        ' Stored after the base constructor runs; InsertItemCore reads it back through Adr to
        ' stamp new rows with this address key.
        Me.SetParentObj(Of Address)("Adr", address)
    End Sub


    ''' <summary>
    ''' Marketing-code counterpart of the address constructor: it filters on MktgCodeKey and stores
    ''' the code as parent. Such a table has no Adr parent, so InsertItemCore stamps only
    ''' MktgCodeKey on new rows.
    ''' </summary>
    Friend Sub New(manager As AddressManager, marketingCode As MarketingCode)
        MyBase.New(manager, Nothing, "([MktgCodeKey] = '" + marketingCode.Key.ToString + "')", "")
        Me.SetParentObj(Of MarketingCode)("MktgCode", marketingCode)
    End Sub


    ''' <summary>
    ''' Nothing unless the table was built with the address constructor; InsertItemCore uses that to
    ''' decide whether to set AdrKey.
    ''' </summary>
    Friend ReadOnly Property Adr() As Address
        Get
            Return Me.GetParentObj(Of Address)("Adr")
        End Get
    End Property


    ''' <summary>
    ''' Nothing unless the table was built with the marketing-code constructor.
    ''' </summary>
    Friend ReadOnly Property MktgCode() As MarketingCode
        Get
            Return Me.GetParentObj(Of MarketingCode)("MktgCode")
        End Get
    End Property


    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Me.Manager
        End Get
    End Property


    ''' <summary>
    ''' Linear search over the loaded rows; an empty table returns Nothing at once, and a key with
    ''' no match also gives Nothing through FirstOrDefault. Equals on two Guids compares their
    ''' values, so any row whose Key equals the argument matches.
    ''' </summary>
    Public Overloads Function ItemByPk(ByVal key As Guid) As AdrToMktg
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function


    ''' <summary>
    ''' Runs for every insert, so rows added to a parent-bound table pick up the parent key without
    ''' the caller setting it.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As AdrToMktg)
        If Not item Is Nothing Then
            ' Overwrites whatever AdrKey the item already had; a table bound to address A turns an
            ' item carrying address B into a link for A.
            If Not Me.Adr Is Nothing Then
                item.AdrKey = Me.Adr.Key
            End If
            If Not Me.MktgCode Is Nothing Then
                item.MktgCodeKey = Me.MktgCode.Key
            End If
        End If

        ' The base insert comes last so the base table already sees the stamped keys.
        MyBase.InsertItemCore(index, item)
    End Sub
End Class


''' <summary>
''' Beschreibung der Datentabelle "tblAdrToPriceList"
''' </summary>
<System.ComponentModel.DisplayName("Preislisten einer Adresse")>
<System.ComponentModel.Description("Tabelle: tblAdrToPriceList. Zuordnung Preislisten zu Addressen")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrToPriceList", DataTableName:="AdrToPriceList",
                     ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrToPriceList
    Inherits DataRowObject(Of AddressManager)

    ''' <summary>
    ''' Implementierung der toString()-Methode
    ''' </summary>
    ''' <returns>Erfasser der letzten Änderung</returns>
    Public Overrides Function ToString() As String
        Return UserEdited
    End Function


    ''' <summary>
    ''' Prüfung mehrerer Spalten auf gültige Inhalte
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim isValid As Boolean = True

        ' Unlike the marketing-code link, only the raw key is checked against Guid.Empty, so a row
        ' passes even when its price list cannot be resolved, for example when no PricingManager
        ' is available.
        If Me.PriceListKey = Guid.Empty Then
            Me.SetColumnError(AddressStrings.ErrorMustSelectPriceLlist, NameOf(Me.PriceListKey))
            isValid = False
        End If

        Return isValid
    End Function


    ''' <summary>
    ''' Vom abgeleiteten Typ werden alle Datensatz-bezogenen abhängigen Daten gelöscht.
    ''' </summary>
    ''' <returns>True=Ok</returns>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Vom abgeleiteten Typ werden alle Datensatz-bezogenen abhängigen Daten gespeichert.
    ''' </summary>
    ''' <returns>True, wenn Ok.</returns>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Eindeutiger Schlüssel der Tabelle zu einer Addresse mit Preisliste.
    ''' </summary>
    ''' <value>Key des Datensatzes</value>
    ''' <remarks>Keine Ausgabe der Spalte</remarks>
    <System.ComponentModel.DisplayName("Key")>
    <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get
    End Property


    ''' <summary>
    ''' Schlüssel zu einer Adresse in der Tabelle tblAddresses
    ''' </summary>
    ''' <value>Key zu tblAddresses</value>
    <System.ComponentModel.DisplayName("Adresse")>
    <System.ComponentModel.Description("Feld: AdrKey. Key to tblAddresses <caption=Adresse> <fielduse=edit> <prompt=Adresse> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Adresse", Description:="Key to tblAddresses",
                                                   ShortName:="Adresse", Prompt:="Adresse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="AdrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property AdrKey As Guid
        Get
            Return Me.GetRowValue(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            ' The relation name "Adr" matches the one the Adr getter below caches under.
            Me.SetRowValue(Of Guid)("AdrKey", value, "Adr")
        End Set
    End Property


    ''' <summary>
    ''' Schlüssel zu einer Adresse in der Tabelle tblAddresses
    ''' </summary>
    ''' <value>Key zu tblAddresses</value>
    <System.ComponentModel.DisplayName("Adresse")>
    <System.ComponentModel.Description("Feld: AdrKey. Key to tblAddresses <caption=Adresse> <fielduse=edit> <prompt=Adresse> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Adresse", Description:="Key to tblAddresses",
                                                   ShortName:="Adresse", Prompt:="Adresse", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="AdrKey", Usage:=Usage.Edit, NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property Adr As Address
        Get
            ' Searches Manager.Addresses by AdrKey only while nothing is cached; a result of
            ' Nothing leaves the cache empty, so the search repeats on later calls.
            If Me.GetRelObject(Of Address)("Adr") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                Me.SetRelObject("Adr", Manager.Addresses.FindItem("Key", Me.AdrKey))  ' vorhandenes Objekt drunter hängen!
            End If
            Return Me.GetRelObject(Of Address)("Adr")
        End Get
    End Property


    ''' <summary>
    ''' Schlüssel zu einer Preisliste in der Tabelle tblPriceList.
    ''' </summary>
    ''' <value>Schüssel zur Tabelle tblPriceList</value>
    <System.ComponentModel.DisplayName("Preisliste")>
    <System.ComponentModel.Description("Feld: PriceListKey. Key to tblPriceList <caption=Preisliste> <fielduse=edit> <prompt=Preisliste> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Preisliste", Description:="Key to tblPriceList",
                                                   ShortName:="Preisliste", Prompt:="Preisliste", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata([FieldName]:="PriceListKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True,
                          IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(False)>
    Public Property PriceListKey As Guid
        Get
            Return Me.GetRowValue(Of Guid)("PriceListKey")
        End Get
        Set(value As Guid)
            ' Links this column to the relation name "PriceList" used by the PriceList getter's
            ' cache.
            Me.SetRowValue(Of Guid)("PriceListKey", value, "PriceList")
        End Set
    End Property


    ''' <summary>
    ''' Schlüssel zu einer Preisliste in der Tabelle tblPriceList.
    ''' </summary>
    ''' <value>Schüssel zur Tabelle tblPriceList</value>
    <System.ComponentModel.DisplayName("Preisliste")>
    <System.ComponentModel.Description("Feld: PriceListKey. Key to tblPriceList <caption=Preisliste> <fielduse=edit> <prompt=Preisliste> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Preisliste", Description:="Key to tblPriceList",
                                                   ShortName:="Preisliste", Prompt:="Preisliste", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="PriceListKey", Usage:=Usage.Edit, NoSearch:=True,
                          IsForeignKey:=True, PkTableName:="tblPriceList", PkFieldName:="Key")>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property PriceList As DataRowObject
        Get
            ' Price lists live in another manager, so each step of the chain Manager, Application,
            ' PricingManager is checked and the getter yields Nothing at the first missing link.
            ' The property is typed as DataRowObject, so callers must cast to reach price-list
            ' members.
            If Me.GetRelObject(Of DataRowObject)("PriceList") Is Nothing Then
                If Me.Manager Is Nothing Then
                    Return Nothing
                End If
                If Me.Manager.Application Is Nothing Then
                    Return Nothing
                End If
                If Me.Manager.Application.PricingManager Is Nothing Then
                    Return Nothing
                End If
                ' Searches PricingManager.PriceLists by PriceListKey and caches the result under
                ' "PriceList", so later reads skip this chain of lookups.
                Me.SetRelObject("PriceList", Me.Manager.Application.PricingManager.PriceLists.FindItem("Key", Me.PriceListKey))  ' vorhandenes Objekt drunter hängen!
            End If
            Return Me.GetRelObject(Of DataRowObject)("PriceList")
        End Get
    End Property


    ''' <summary>
    ''' Flag, der anzeigt, ob die Preisliste eines Kunden für eine Adresse aktiv ist
    ''' </summary>
    ''' <value>Aktiv</value>
    <System.ComponentModel.DisplayName("Aktiv")>
    <System.ComponentModel.Description("Feld: IsActive. PriceList active <caption=Aktiv> <fielduse=edit> <prompt=Aktiv> <sort=4>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Aktiv", Description:="PriceList active",
                                                   ShortName:="Aktiv", Prompt:="Aktiv", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="IsActive", Usage:=Usage.Edit)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <System.ComponentModel.Browsable(True)>
    Public Property IsActive As Boolean
        Get
            ' The getter passes True as the second argument to GetRowValue, while the setter
            ' writes the value with no relation name because this column has no related object.
            Return Me.GetRowValue(Of Boolean)("IsActive", True)
        End Get
        Set(value As Boolean)
            Me.SetRowValue(Of Boolean)("IsActive", value)
        End Set
    End Property


    ''' <summary>
    ''' Datum der letzten Änderung des Datensatzes
    ''' </summary>
    ''' <value>Datum der letzten Änderung am Datensatz</value>
    ''' <remarks>Automatisch eingetragen</remarks>
    <System.ComponentModel.DisplayName("Aenderungsdatum")>
    <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=6>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum",
                                                   Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="DateEdited", Usage:=Usage.View)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            Return Me.GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property


    ''' <summary>
    ''' Kürzel des Erfassers der letzten Änderung an diesem Datensatz
    ''' </summary>
    ''' <value>Erfasser der letzten Änderung, max. 25 Stellen</value>
    ''' <remarks>Wird programmatisch festgelegt</remarks>
    <System.ComponentModel.DisplayName("Erfasser")>
    <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=7>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser",
                                                   Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata([FieldName]:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <System.ComponentModel.Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            Return Me.GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Returns exactly Manager; the Obsolete flag False makes its use a warning, not an error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns the row itself as a browsable column, for bindings that need the whole
    ''' AdrToPriceList object.
    ''' </summary>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself As AdrToPriceList
        Get
            Return Me
        End Get
    End Property

End Class


''' <summary>
''' Collection of AdrToPriceList rows. It offers the same construction options as AdrToMktgs, except
''' for a marketing-code parent; only an address can be the parent here.
''' </summary>
<System.ComponentModel.DisplayName("Preislisten einer Adresse")>
<System.ComponentModel.Description("Tabelle: tblAdrToPriceList. Zuordnung Preislisten zu Addressen")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblAdrToPriceList", DataTableName:="AdrToPriceList",
                     ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class AdrToPriceLists
    Inherits Table(Of AdrToPriceList, AddressManager)

    ''' <param name="propertyName">Name der geänderten Eigenschaft</param>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        ' Forwards to the base implementation with no extra handling.
        MyBase.OnPropertyChanged(propertyName)
    End Sub


    Friend Sub New(ByVal manager As AddressManager)
        MyBase.New(manager)
    End Sub


    ''' <summary>
    ''' noLoadData is handed on to the base, which decides whether rows are fetched now.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub


    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String, ByVal sort As String)
        ' Nothing fills the base's list-delegate slot; rows are selected by the filter and sort
        ' instead.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub


    Friend Sub New(ByVal manager As AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub


    ''' <summary>
    ''' Rows come from the getList delegate along with a source table, rather than from a filter.
    ''' </summary>
    Friend Sub New(ByVal manager As AddressManager, getList As Func(Of IEnumerable(Of AdrToPriceList)), ByVal sort As String, ByVal sourceList As AdrToPriceLists)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub


    Friend Sub New(ByVal manager As AddressManager, ByVal getList As Func(Of IEnumerable(Of AdrToPriceList)), ByVal sourceList As AdrToPriceLists)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    Friend Sub New(ByVal manager As AddressManager, ByVal address As Address)
        ' Filter text takes the form "([AdrKey] = 'hex-guid')" built from address.Key, so address
        ' must not be Nothing. The address is stored as parent afterwards so inserts can stamp its
        ' key.
        MyBase.New(manager, Nothing, "([AdrKey] = '" + address.Key.ToString + "')", "")
        Me.SetParentObj(Of Address)("Adr", address)
    End Sub


    Friend ReadOnly Property Adr() As Address
        Get
            ' Nothing for every constructor except the address one, in which case InsertItemCore
            ' leaves AdrKey alone.
            Return Me.GetParentObj(Of Address)("Adr")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property AddressManager() As AddressManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Liefert einen Eintrag aufgrund seines Primärschlüssels
    ''' </summary>
    ''' <param name="key">Schlüssel des Eintrags</param>
    Public Overloads Function ItemByPk(ByVal key As Guid) As AdrToPriceList
        ' Linear scan over the loaded rows comparing Key values; Nothing comes back for an empty
        ' table or when no row has that key.
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) (Equals(itm.Key, key))).FirstOrDefault)
    End Function


    ''' <summary>
    ''' Only AdrKey is stamped here, and it replaces any key the item already carries. PriceListKey
    ''' stays as the caller set it, so Validating catches a row added without one.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As AdrToPriceList)
        If Not item Is Nothing Then
            If Not Me.Adr Is Nothing Then
                item.AdrKey = Me.Adr.Key
            End If
        End If

        ' The base insert runs after stamping, so it already sees the parent address key.
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
