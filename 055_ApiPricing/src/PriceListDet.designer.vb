Imports System.Text
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Data


<DisplayName("Preislistendetails")> _
<Description("Tabelle: tblPriceListDet. table for pricelists of various pricelist types siôme field will be only used by single pricelisttype. otherones can be used by sevral types")> _
<GridEditable(False)> _
<EntityClassMetadata(TableName:="tblPriceListDet", DataTableName:="PriceListDet", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, _
FilteringOnServer:=True, DefaultSort:="Part, ObjectItem, WasteType, ObjectType")> _
Public Class PriceListDet
    Inherits DataRowObject(Of PricingManager)
    Implements Common.IVatConvertion

#Region "Field: Key"

    ''' <summary>Key</summary>
    <DisplayName("Key")> _
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, IsPrimaryKey:=True, NoFilter:=True, NoSearch:=True)> _
    <Editable(True)> _
    <Browsable(False)> _
    Public ReadOnly Property Key() As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("Key")
        End Get
    End Property

#End Region

#Region "Field: PriceListKey"

    ''' <summary>Preisliste</summary>
    <DisplayName("Preisliste")> _
    <Description("Feld: PriceListKey. Key to Pricelist <caption=Preisliste> <fielduse=mand> <prompt=Preisliste> <sort=2>")> _
    <Display(Name:="Preisliste", Description:="Key to Pricelist", ShortName:="Preisliste", Prompt:="Preisliste", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="PriceListKey", Usage:=Usage.Mandatory, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblPriceList", PkFieldName:="Key")> _
    <Editable(False)> _
    <Required()> _
    <Browsable(False)> _
    Public Property PriceListKey() As System.Guid
        Get
            Return GetRowValue(Of System.Guid)("PriceListKey")
        End Get
        Set(ByVal Value As System.Guid)
            SetRowValue(Of System.Guid)("PriceListKey", Value, "PriceList")
        End Set
    End Property

    ''' <summary>Preisliste</summary>
    <DisplayName("Preisliste")> _
    <Description("Feld: PriceListKey. Key to Pricelist <caption=Preisliste> <fielduse=mand> <prompt=Preisliste> <sort=2>")> _
    <Display(Name:="Preisliste", Description:="Key to Pricelist", ShortName:="Preisliste", Prompt:="Preisliste", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="PriceListKey", Usage:=Usage.Mandatory, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblPriceList", PkFieldName:="Key")> _
    <Editable(True)> _
    <Required()> _
    <Browsable(True)> _
    Public ReadOnly Property PriceList() As PriceList
        Get
            If GetRelObject(Of PriceList)("PriceList") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    SetRelObject("PriceList", Manager.PriceLists.FindItem("Key", PriceListKey))
                End If
            End If
            Return GetRelObject(Of PriceList)("PriceList")
        End Get
    End Property

#End Region

#Region "Field: PartKey"

    ''' <summary>Artikel</summary>
    <DisplayName("Artikel")> _
    <Description("Feld: PartsKey. Key to parts only by priclist parts <caption=Artikel> <fielduse=edit> <prompt=Artikel> <sort=3>")> _
    <Display(Name:="Artikel", Description:="Key to parts only by priclist parts", ShortName:="Artikel", Prompt:="Artikel", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="PartsKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblParts", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property PartKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("PartsKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("PartsKey", Value, "Part")
        End Set
    End Property

    ''' <summary>Artikel</summary>
    <DisplayName("Artikel")> _
    <Description("Feld: PartsKey. Key to parts only by priclist parts <caption=Artikel> <fielduse=edit> <prompt=Artikel> <sort=3>")> _
    <Display(Name:="Artikel", Description:="Key to parts only by priclist parts", ShortName:="Artikel", Prompt:="Artikel", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="PartsKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblParts", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property Part() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("Part") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.PartsManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("Part", Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("Part")
        End Get
    End Property

#End Region

#Region "Field: ObjectItemKey"

    ''' <summary>Behälter</summary>
    <DisplayName("Behälter")> _
    <Description("Feld: ObjectItemsKey. key to tblObjectItems used by pricelist for objects, docking and Waste <caption=Behälter> <fielduse=edit> <prompt=Behälter wählen> <sort=4>")> _
    <Display(Name:="Behälter", Description:="key to tblObjectItems used by pricelist for objects, docking and Waste", ShortName:="Behälter", Prompt:="Behälter wählen", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="ObjectItemsKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property ObjectItemKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("ObjectItemsKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("ObjectItemsKey", Value, "ObjectItem")
        End Set
    End Property

    ''' <summary>Behälter</summary>
    <DisplayName("Behälter")> _
    <Description("Feld: ObjectItemsKey. key to tblObjectItems used by pricelist for objects, docking and Waste <caption=Behälter> <fielduse=edit> <prompt=Behälter wählen> <sort=4>")> _
    <Display(Name:="Behälter", Description:="key to tblObjectItems used by pricelist for objects, docking and Waste", ShortName:="Behälter", Prompt:="Behälter wählen", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="ObjectItemsKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property ObjectItem() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("ObjectItem") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.PartsManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("ObjectItem", Manager.Application.PartsManager.ObjectItems.FindItem("Key", ObjectItemKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("ObjectItem")
        End Get
    End Property

#End Region

#Region "Field: WasteTypeKey"

    ''' <summary>Abfallarten</summary>
    <DisplayName("Abfallarten")> _
    <Description("Feld: WasteTypeKey. key to Wastetypes <caption=Abfallarten> <fielduse=edit> <prompt=Abfallarten> <sort=5>")> _
    <Display(Name:="Abfallarten", Description:="key to Wastetypes", ShortName:="Abfallarten", Prompt:="Abfallarten", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="WasteTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblWasteType", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property WasteTypeKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("WasteTypeKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("WasteTypeKey", Value, "WasteType")
        End Set
    End Property

    ''' <summary>Abfallarten</summary>
    <DisplayName("Abfallarten")> _
    <Description("Feld: WasteTypeKey. key to Wastetypes <caption=Abfallarten> <fielduse=edit> <prompt=Abfallarten> <sort=5>")> _
    <Display(Name:="Abfallarten", Description:="key to Wastetypes", ShortName:="Abfallarten", Prompt:="Abfallarten", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="WasteTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblWasteType", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property WasteType() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("WasteType") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.BalanceManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("WasteType", Manager.Application.BalanceManager.WasteTypes.FindItem("Key", WasteTypeKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("WasteType")
        End Get
    End Property

#End Region

#Region "Field: ObjectTypeKey"

    ''' <summary>Behältertyp</summary>
    <DisplayName("Behältertyp")> _
    <Description("Feld: ObjectTypeKey. key to Objecttype <caption=Behältertyp> <fielduse=edit> <prompt=Behältertyp> <sort=6>")> _
    <Display(Name:="Behältertyp", Description:="key to Objecttype", ShortName:="Behältertyp", Prompt:="Behältertyp", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property ObjectTypeKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("ObjectTypeKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("ObjectTypeKey", Value, "ObjectType")
        End Set
    End Property

    ''' <summary>Behältertyp</summary>
    <DisplayName("Behältertyp")> _
    <Description("Feld: ObjectTypeKey. key to Objecttype <caption=Behältertyp> <fielduse=edit> <prompt=Behältertyp> <sort=6>")> _
    <Display(Name:="Behältertyp", Description:="key to Objecttype", ShortName:="Behältertyp", Prompt:="Behältertyp", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="ObjectTypeKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblObjectTypes", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property ObjectType() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("ObjectType") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.PartsManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("ObjectType", Manager.Application.PartsManager.ObjectTypes.FindItem("Key", ObjectTypeKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("ObjectType")
        End Get
    End Property

#End Region

#Region "Field: ValidFrom"

    ''' <summary>Gültig von</summary>
    <DisplayName("Gültig von")> _
    <Description("Feld: ValidFrom. valid from date <caption=Gültig von> <fielduse=mand> <prompt=Gültig von> <sort=7>")> _
    <Display(Name:="Gültig von", Description:="valid from date", ShortName:="Gültig von", Prompt:="Gültig von", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="ValidFrom", Usage:=Usage.Mandatory)> _
    <Editable(True)> _
    <Required()> _
    <Browsable(True)> _
    Public Property ValidFrom() As System.Nullable(Of System.DateTime)
        Get
            Return GetRowValue(Of System.Nullable(Of System.DateTime))("ValidFrom")
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            SetRowValue(Of System.Nullable(Of System.DateTime))("ValidFrom", Value)
        End Set
    End Property

#End Region

#Region "Field: ValidTo"

    ''' <summary>Gültig bis</summary>
    <DisplayName("Gültig bis")> _
    <Description("Feld: ValidTo. valid to date <caption=Gültig bis> <fielduse=edit> <prompt=Gültig bis> <sort=8>")> _
    <Display(Name:="Gültig bis", Description:="valid to date", ShortName:="Gültig bis", Prompt:="Gültig bis", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="ValidTo", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property ValidTo() As System.Nullable(Of System.DateTime)
        Get
            Return GetRowValue(Of System.Nullable(Of System.DateTime))("ValidTo")
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            SetRowValue(Of System.Nullable(Of System.DateTime))("ValidTo", Value)
        End Set
    End Property

#End Region

#Region "Field: Weight"

    ''' <summary>Gewicht von</summary>
    <DisplayName("Gewicht von")> _
    <Description("Feld: WeightFrom. only by Kehrichtpreisliste valid wheigt from <caption=Gewicht von> <fielduse=edit> <prompt=Gewicht von> <sort=9>")> _
    <Display(Name:="Gewicht von", Description:="only by Kehrichtpreisliste valid wheigt from", ShortName:="Gewicht von", Prompt:="Gewicht von", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="WeightFrom", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property WeightFrom() As System.Single
        Get
            Return GetRowValue(Of System.Single)("WeightFrom", 0)
        End Get
        Set(ByVal Value As System.Single)
            SetRowValue(Of System.Single)("WeightFrom", Value)
        End Set
    End Property

    ''' <summary>Gewicht bis</summary>
    <DisplayName("Gewicht bis")> _
    <Description("Feld: WeightTo. only by Kehrichtpreisliste valid wheigt to <caption=Gewicht bis> <fielduse=edit> <prompt=Gewicht bis> <sort=10>")> _
    <Display(Name:="Gewicht bis", Description:="only by Kehrichtpreisliste valid wheigt to", ShortName:="Gewicht bis", Prompt:="Gewicht bis", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="WeightTo", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property WeightTo() As System.Single
        Get
            Return GetRowValue(Of System.Single)("WeightTo", 0)
        End Get
        Set(ByVal Value As System.Single)
            SetRowValue(Of System.Single)("WeightTo", Value)
        End Set
    End Property

#End Region

#Region "Field: WeightOne"

    ''' <summary>Anzahl 1</summary>
    <DisplayName("Anzahl 1")> _
    <Description("Feld: WeightOne. only by Kehrichtpreisliste valid 1 insteda of actual wheigt <caption=Anzahl 1> <fielduse=edit> <prompt=1 anstelle von Gewicht in Dokument> <sort=11>")> _
    <Display(Name:="Anzahl 1", Description:="only by Kehrichtpreisliste valid 1 insteda of actual wheigt", ShortName:="Anzahl 1", Prompt:="1 anstelle von Gewicht in Dokument", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="WeightOne", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property WeightOne() As Boolean
        Get
            Return GetRowValue(Of Boolean)("WeightOne", False)
        End Get
        Set(ByVal Value As Boolean)
            SetRowValue(Of Boolean)("WeightOne", Value)
        End Set
    End Property

#End Region

#Region "Field: NbrFrom"

    ''' <summary>Nummer von</summary>
    <DisplayName("Nummer von")> _
    <Description("Feld: NbrFrom. only valid by parts pricelist valid from amount <caption=Nummer von> <fielduse=edit> <prompt=Nummer von> <sort=12>")> _
    <Display(Name:="Nummer von", Description:="only valid by parts pricelist valid from amount", ShortName:="Nummer von", Prompt:="Nummer von", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="NbrFrom", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property NbrFrom() As System.Single
        Get
            Return GetRowValue(Of System.Single)("NbrFrom", 0)
        End Get
        Set(ByVal Value As System.Single)
            SetRowValue(Of System.Single)("NbrFrom", Value)
        End Set
    End Property

#End Region

#Region "Field: NbrTo"

    ''' <summary>Nummer bis</summary>
    <DisplayName("Nummer bis")> _
    <Description("Feld: NbrTo. only valid by parts pricelist valid to amount <caption=Nummer bis> <fielduse=edit> <prompt=Nummer bis> <sort=13>")> _
    <Display(Name:="Nummer bis", Description:="only valid by parts pricelist valid to amount", ShortName:="Nummer bis", Prompt:="Nummer bis", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="NbrTo", Usage:=Usage.Edit)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property NbrTo() As System.Single
        Get
            Return GetRowValue(Of System.Single)("NbrTo", 0)
        End Get
        Set(ByVal Value As System.Single)
            SetRowValue(Of System.Single)("NbrTo", Value)
        End Set
    End Property

#End Region

#Region "Field: Price1"

    ''' <summary>Preis</summary>
    <DisplayName("Preis")> _
    <Description("Feld: Price1. valid price <caption=Preis> <fielduse=edit> <prompt=Preis> <sort=14>")> _
    <Display(Name:="Preis", Description:="valid price", ShortName:="Preis", Prompt:="Preis", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="Price1", Usage:=Usage.Edit, MaxLength:=19)> _
    <Editable(True)> _
    <Browsable(True)> _
    Public Property Price1() As System.Decimal
        Get
            Return GetRowValue(Of System.Decimal)("Price1", Decimal.Zero)
        End Get
        Set(ByVal Value As System.Decimal)
            SetRowValue(Of System.Decimal)("Price1", Value)
        End Set
    End Property

#End Region

#Region "Field: Price1VATKey"

    ''' <summary>MWST Preis</summary>
    <DisplayName("MWST Preis")> _
    <Description("Feld: Price1VATKey. VAT of price <caption=MWST Preis> <fielduse=edit> <prompt=Mehwertsteuer für Preis> <sort=15>")> _
    <Display(Name:="MWST Preis", Description:="VAT of price", ShortName:="MWST Preis", Prompt:="Mehwertsteuer für Preis", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="Price1VATKey", Usage:=Usage.Edit, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblTaxes", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property Price1VATKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("Price1VATKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("Price1VATKey", Value, "Price1VAT")
        End Set
    End Property

    ''' <summary>MWST Preis</summary>
    <DisplayName("MWST Preis")> _
    <Description("Feld: Price1VATKey. VAT of price <caption=MWST Preis> <fielduse=edit> <prompt=Mehwertsteuer für Preis> <sort=15>")> _
    <Display(Name:="MWST Preis", Description:="VAT of price", ShortName:="MWST Preis", Prompt:="Mehwertsteuer für Preis", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="Price1VATKey", Usage:=Usage.Edit, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblTaxes", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property Price1VAT() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("Price1VAT") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.FinancialManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("Price1VAT", Manager.Application.FinancialManager.Taxes.FindItem("Key", Price1VATKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("Price1VAT")
        End Get
    End Property

#End Region

#Region "Field: TextCodeKey"

    ''' <summary>Textcode</summary>
    <DisplayName("Textcode")> _
    <Description("Feld: TextCodeKey. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=16>")> _
    <Display(Name:="Textcode", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode", Prompt:="Texcode für alternativen Text", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
    <EntityMemberMetadata(FieldName:="TextCodeKey", Usage:=Usage.DropDownText, IsForeignKey:=True, NoFilter:=True, NoSearch:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Editable(False)> _
    <Browsable(False)> _
    Public Property TextCodeKey() As System.Nullable(Of System.Guid)
        Get
            Return GetRowValue(Of System.Nullable(Of System.Guid))("TextCodeKey")
        End Get
        Set(ByVal Value As System.Nullable(Of System.Guid))
            SetRowValue(Of System.Nullable(Of System.Guid))("TextCodeKey", Value, "TextCode")
        End Set
    End Property

    ''' <summary>Textcode</summary>
    <DisplayName("Textcode")> _
    <Description("Feld: TextCodeKey. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=16>")> _
    <Display(Name:="Textcode", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode", Prompt:="Texcode für alternativen Text", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="TextCodeKey", Usage:=Usage.DropDownText, IsForeignKey:=True, NoSearch:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")> _
    <Editable(True)> _
    <Browsable(True)> _
    Public ReadOnly Property TextCode() As Ixtelix.Data.DataRowObject
        Get
            If GetRelObject(Of Ixtelix.Data.DataRowObject)("TextCode") Is Nothing Then
                If Manager Is Nothing Then
                    Return Nothing
                Else
                    If Manager.Application Is Nothing Then
                        Return Nothing
                    Else
                        If Manager.Application.BaseDataManager Is Nothing Then
                            Return Nothing
                        Else
                            SetRelObject("TextCode", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", TextCodeKey))
                        End If
                    End If
                End If
            End If
            Return GetRelObject(Of Ixtelix.Data.DataRowObject)("TextCode")
        End Get
    End Property

#End Region

#Region "Field: DateEdited"

    ''' <summary>Aenderungsdatum</summary>
    <DisplayName("Aenderungsdatum")> _
    <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=18>")> _
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)> _
    <Editable(False)> _
    <Browsable(True)> _
    Public ReadOnly Property DateEdited() As System.DateTime
        Get
            Return GetRowValue(Of System.DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

#End Region

#Region "Field: UserEdited"

    ''' <summary>Erfasser</summary>
    <DisplayName("Erfasser")> _
    <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=19>")> _
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)> _
    <Editable(False)> _
    <Browsable(True)> _
    Public ReadOnly Property UserEdited() As System.String
        Get
            Return GetRowValue(Of System.String)("UserEdited", "sys")
        End Get
    End Property

#End Region


    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
              "Please use the ""Manager"" property from now on!", False)> _
    <Browsable(False)> _
    <[ReadOnly](True)> _
    Public ReadOnly Property PricingManager As PricingManager
        Get
            Return Manager
        End Get
    End Property

    <Browsable(True)> _
    <[ReadOnly](True)> _
    Public ReadOnly Property Myself() As PriceListDet
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property PLType() As PLType
        Get
            If PriceList Is Nothing Then
                Return Pricing.PLType.None
            Else
                Return PriceList.PLType
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New Text.StringBuilder
        If ObjectItem IsNot Nothing Then
            sb.Append(ObjectItem.ToString)
        End If
        If WasteType IsNot Nothing Then
            sb.Append(WasteType.ToString)
        End If
        If Part IsNot Nothing Then
            sb.Append(Part.ToString)
        End If
        If ObjectType IsNot Nothing Then
            sb.Append(ObjectType.ToString)
        End If
        Return sb.ToString
    End Function


    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        Select Case propertyName
            Case "ValidFrom"
                If ValidTo = defaultDate Then
                    ValidTo = New DateTime(ValidFrom.GetValueOrDefault.Year, 12, 31)
                End If
            Case "ValidTo"
                If ValidFrom = defaultDate Then
                    ValidFrom = New DateTime(ValidTo.GetValueOrDefault.Year, 1, 1)
                End If

            Case "IsSelectedForConvertion"
                If IsSelectedForConvertion Then
                    Manager.Application.ItemsForVatConvertion.Add(Me)
                Else
                    Manager.Application.ItemsForVatConvertion.Remove(Me)
                End If

            Case "Price1VAT"
                OnPropertyChanged("Tax1") 'This forces the update of the [Tax1] if the property changes on the rowobject
        End Select

        MyBase.OnPropertyChanged(propertyName)
    End Sub

    Public ReadOnly Property Name As String Implements Common.IVatConvertion.Name
        Get
            If Not (ObjectItemKey Is Nothing Or ObjectItemKey = Guid.Empty) AndAlso ObjectItem IsNot Nothing Then
                Return PriceList.PListName & " (" + CObj(ObjectItem).ObjItemInfo + ")"
            ElseIf Not (WasteTypeKey Is Nothing Or WasteTypeKey = Guid.Empty) AndAlso WasteType IsNot Nothing Then
                Return PriceList.PListName & " (" & WasteType.ToString & ")"
            ElseIf Not (PartKey Is Nothing Or PartKey = Guid.Empty) AndAlso Part IsNot Nothing Then
                Return PriceList.PListName & " (" & Part.ToString & ")"
            ElseIf Not (ObjectTypeKey Is Nothing Or ObjectTypeKey = Guid.Empty) AndAlso ObjectType IsNot Nothing Then
                Return PriceList.PListName & " (" & ObjectType.ToString & ")"
            Else
                Return PriceList.PListName
            End If
        End Get
    End Property


    Public Property Tax1 As Object Implements Common.IVatConvertion.Tax1
        Get
            Return Price1VAT
        End Get
        Set(value As Object)
            Dim tax As Financial.Tax = TryCast(value, Financial.Tax)
            Price1VATKey = If(tax Is Nothing, Guid.Empty, tax.Key)
        End Set
    End Property


    Public Property Tax2 As Object Implements Common.IVatConvertion.Tax2
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax3 As Object Implements Common.IVatConvertion.Tax3
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Public Property Tax4 As Object Implements Common.IVatConvertion.Tax4
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    Private _IsSelectedForConvertion As Boolean

    Public Property IsSelectedForConvertion As Boolean Implements Common.IVatConvertion.IsSelectedForConvertion
        Get
            Return _IsSelectedForConvertion
        End Get
        Set(Value As Boolean)
            If Not Object.Equals(_IsSelectedForConvertion, Value) Then
                _IsSelectedForConvertion = Value
                OnPropertyChanged("IsSelectedForConvertion")
            End If
        End Set
    End Property

    Public Sub SaveVat() Implements Common.IVatConvertion.SaveVat
        Save(False)
    End Sub
    Private _HasValidationError As Boolean

    Public Property HasValidationError As Boolean
        Get
            Return _HasValidationError
        End Get
        Set(Value As Boolean)
            If Not Object.Equals(_HasValidationError, Value) Then
                _HasValidationError = Value
                OnPropertyChanged("HasValidationError")
            End If
        End Set
    End Property

    Public defaultDate As New Date(1900, 1, 1)

    Friend Sub PList_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        Select Case e.PropertyName
            Case "PListTypeKey"
                OnPropertyChanged("PLType")
        End Select
    End Sub
End Class
