' Maps one row of tblPricingTypes, which names where a price comes from. Per the field
' descriptions, IsPricelist tells whether it is a defined price list, referenced by the nullable
' Pricelist Guid, or a keyword with a short code. Column access goes through GetRowValue and
' SetRowValue, with default arguments for Typename, IsPricelist, DateEdited and UserEdited.
' PricingBaseDets is created on first read and cached in the row's relation store, so later reads
' return the same collection. Validating and the reference-data hooks return True, so nothing here
' ties IsPricelist to the Pricelist or keyword fields.
Imports Gallanix.Dal
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data

''' <summary>
''' Represent the basic information to a price, where the price comes from
''' </summary>
<System.ComponentModel.DisplayName("Preistypen")>
<System.ComponentModel.Description("Tabelle: " & "tblPricingTypes" & ". Tyble which stores different pricing types " &
                                   "Either it is a keyword like: adr=price from adress art=price from artikel " &
                                   "or it is a name of a defined pricelist")>
<Ixtelix.Data.GridEditable(True)>
<Ixtelix.Data.EntityClassMetadata(
    TableName:="tblPricingTypes",
    DataTableName:="PricingTypes",
    ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
    FilteringOnServer:=True)>
Public Class PricingType
   Inherits DataRowObject(Of PricingManager)


   ''' <summary>
   ''' Builds the detail collection lazily, with this type as its parent, and stores it under
   ''' "PricingBaseDets". Being Friend, it can only be reached from within the assembly.
   ''' </summary>
   <System.ComponentModel.DisplayName("Presidetailtypen")>
   <System.ComponentModel.Browsable(False)>
   Friend ReadOnly Property PricingBaseDets As PricingBaseDets
      Get
         ' On first access nothing is stored yet, so a new collection is created from this row's
         ' Manager and the row itself.
         If Me.GetRelObject(Of PricingBaseDets)("PricingBaseDets") Is Nothing Then
            Me.SetRelObject(
                  "PricingBaseDets",
                  New PricingBaseDets(Me.Manager, Me))
         End If
         ' Reads back from the store rather than returning the new object, so the caller gets
         ' whatever instance is cached there.
         Return Me.GetRelObject(Of PricingBaseDets)("PricingBaseDets")
      End Get
   End Property

   ''' <summary>
   ''' Field: Key
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="Key",
       IsPrimaryKey:=True,
       NoFilter:=True,
       NoSearch:=True,
       Usage:=Ixtelix.Data.Usage.Hidden)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "Key" & ". " &
                                     "" & "Key" & " " &
                                     "<caption=" & "Key" & "> " &
                                     "<fielduse=hidden> " &
                                     "<prompt=> " &
                                     "<sort=1>")>
   <Display(
       Name:="Key",
       Description:="Key",
       ShortName:="Key",
       AutoGenerateField:=False,
       AutoGenerateFilter:=False,
       Order:=1)>
   <System.ComponentModel.Browsable(False)>
   <System.ComponentModel.DisplayName("Key")>
   Public ReadOnly Property Key As System.Guid
      Get
         ' Primary key, read from the row. It has no setter, so callers can't change it through
         ' this property.
         Return Me.GetRowValue(Of System.Guid)("Key")
      End Get
   End Property

   ''' <summary>
   ''' Field: Typename
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="Typename",
       Usage:=Ixtelix.Data.Usage.Mandatory,
       MaxLength:=25)>
   <Editable(True)>
   <Required()>
   <System.ComponentModel.Description("Feld: " & "Typename" & ". " &
                                     "Name of Type like Artikelpreise, Name of Pricelist, Price from adress, etc. " &
                                     "<caption=Preislistenname> " &
                                     "<fielduse=mand> " &
                                     "<prompt=Name der Preisliste> " &
                                     "<sort=2>")>
   <Display(
       Name:="Preislistenname",
       Description:="Name of Type like Artikelpreise, Name of Pricelist, Price from adress, etc.",
       ShortName:="Preislistenname",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=2,
       Prompt:="Name der Preisliste")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Preislistenname")>
   Public Property Typename As String
      Get
         ' Supplies "" as the default argument. ToString returns this value, so an unset name
         ' shows as empty text.
         Return Me.GetRowValue(Of String)("Typename", "")
      End Get
      Set(value As String)
         ' The Required attribute and the 25-character limit come from the attributes. This setter
         ' only forwards the value.
         Me.SetRowValue(Of String)("Typename", value)
      End Set
   End Property

   ''' <summary>
   ''' Field: IsPricelist
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="IsPricelist",
       Usage:=Ixtelix.Data.Usage.Edit)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "IsPricelist" & ". " &
                                     "Flag if data are comming from a defined pricelist otherwise from a keyword " &
                                     "<caption=Preislistenherkunft> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Herkunft der Preisliste> " &
                                     "<sort=3>")>
   <Display(
       Name:="Preislistenherkunft",
       Description:="Flag if data are comming from a defined pricelist otherwise from a keyword",
       ShortName:="Preislistenherkunft",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=3,
       Prompt:="Herkunft der Preisliste")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Preislistenherkunft")>
   Public Property IsPricelist As Boolean
      Get
         ' Defaults to False, so a row without a value counts as keyword-based in the sense of the
         ' flag's description.
         Return Me.GetRowValue(Of Boolean)("IsPricelist", False)
      End Get
      Set(value As Boolean)
         ' Changing the flag doesn't touch Pricelist or the keyword fields, so values for both
         ' kinds of source can coexist on one row.
         Me.SetRowValue(Of Boolean)("IsPricelist", value)
      End Set
   End Property



   ''' <summary>
   ''' Field: Pricelist
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="Pricelist",
       Usage:=Ixtelix.Data.Usage.DropDown)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "Pricelist" & ". " &
                                     "Key to a pricelist " &
                                     "<caption=Schlüssel zu Preisliste> " &
                                     "<fielduse=dd> " &
                                     "<prompt=Schlüssel zu Preisliste> " &
                                     "<sort=4>")>
   <Display(
       Name:="Schlüssel zu Preisliste",
       Description:="Key to a pricelist",
       ShortName:="Schlüssel zu Preisliste",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=4,
       Prompt:="Schlüssel zu Preisliste")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Schlüssel zu Preisliste")>
   Public Property Pricelist As System.Nullable(Of System.Guid)
      Get
         ' Nullable Guid, where Nothing means no price list is referenced. The metadata presents
         ' it as a drop-down.
         Return Me.GetRowValue(Of System.Nullable(Of System.Guid))("Pricelist")
      End Get
      Set(value As System.Nullable(Of System.Guid))
         ' Accepts Nothing as well as a Guid.
         Me.SetRowValue(Of System.Nullable(Of System.Guid))("Pricelist", value)
      End Set
   End Property

   ''' <summary>
   ''' Field: PriceKeyword
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="PriceKeyword",
       Usage:=Ixtelix.Data.Usage.Edit,
       MaxLength:=25)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "PriceKeyword" & ". " &
                                     "<caption=Kurzname> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Schlüsselwort der Preisliste> " &
                                     "<sort=5>")>
   <Display(
       Name:="Kurzname",
       ShortName:="Kurzname",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=5,
       Prompt:="Schlüsselwort der Preisliste")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Kurzname")>
   Public Property PriceKeyword As String
      Get
         ' No default argument is passed, unlike Typename.
         Return Me.GetRowValue(Of String)("PriceKeyword")
      End Get
      Set(value As String)
         ' The 25-character limit is declared in the metadata only.
         Me.SetRowValue(Of String)("PriceKeyword", value)
      End Set
   End Property

   ''' <summary>
   ''' Field: PriceKeywordCode
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="PriceKeywordCode",
       Usage:=Ixtelix.Data.Usage.Edit,
       MaxLength:=3)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "PriceKeywordCode" & ". " &
                                     "short keywordcode to be used in programcode :-) " &
                                     "<caption=Kurzcode> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Kurzcode für Programme> " &
                                     "<sort=6>")>
   <Display(
       Name:="Kurzcode",
       Description:="short keywordcode to be used in programcode :-)",
       ShortName:="Kurzcode",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=6,
       Prompt:="Kurzcode für Programme")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Kurzcode")>
   Public Property PriceKeywordCode As String
      Get
         ' Three-character code. Like PriceKeyword, its getter passes no default.
         Return Me.GetRowValue(Of String)("PriceKeywordCode")
      End Get
      Set(value As String)
         ' Forwards the value without a length check.
         Me.SetRowValue(Of String)("PriceKeywordCode", value)
      End Set
   End Property


   ''' <summary>
   ''' Field: DateEdited
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="DateEdited",
       Usage:=Ixtelix.Data.Usage.View)>
   <Editable(False)>
   <System.ComponentModel.Description("Feld: " & "DateEdited" & ". " &
                                     "<caption=Aenderungsdatum> " &
                                     "<fielduse=view> " &
                                     "<prompt=Aenderungsdatum> " &
                                     "<sort=8>")>
   <Display(
       Name:="Aenderungsdatum",
       ShortName:="Aenderungsdatum",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=8,
       Prompt:="Aenderungsdatum")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Aenderungsdatum")>
   Public ReadOnly Property DateEdited As System.DateTime
      Get
         ' Read-only. The default argument is midnight on 1 January 1900.
         Return Me.GetRowValue(Of System.DateTime)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
      End Get
   End Property

   ''' <summary>
   ''' Field: UserEdited
   ''' </summary>
   <EntityMemberMetadata(
       FieldName:="UserEdited",
       MaxLength:=25,
       Usage:=Ixtelix.Data.Usage.View)>
   <Editable(False)>
   <System.ComponentModel.Description("Feld: " & "UserEdited" & ". " &
                                     "<caption=Erfasser> " &
                                     "<fielduse=view> " &
                                     "<prompt=Erfasser> " &
                                     "<sort=9>")>
   <Display(
       Name:="Erfasser",
       ShortName:="Erfasser",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=9,
       Prompt:="Erfasser")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Erfasser")>
   Public ReadOnly Property UserEdited As String
      Get
         ' Read-only, with "sys" as the default argument.
         Return Me.GetRowValue(Of String)("UserEdited", "sys")
      End Get
   End Property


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

   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.ReadOnly(True)>
   Public ReadOnly Property Myself As PricingType
      Get
         ' Exposes the row object itself as a browsable, read-only property value.
         Return Me
      End Get
   End Property

   Public Overrides Function ToString() As String
      ' Displays the type name, which is why the Typename getter passes a default.
      Return Me.Typename
   End Function

   Protected Overrides Function Validating() As Boolean
      ' Accepts every row. No checks of Typename, IsPricelist or Pricelist happen here.
      Return True
   End Function

   Protected Overrides Function DeleteReferenceData() As Boolean
      ' Reports success without deleting any related data, including the PricingBaseDets
      ' collection.
      Return True
   End Function

   Protected Overrides Function SaveReferenceData() As Boolean
      ' Reports success without saving any related data, including the PricingBaseDets collection.
      Return True
   End Function

End Class
