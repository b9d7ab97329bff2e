' Defines the PriceSources table collection and its PriceSource row type for tblPriceSources, both
' tied to a PricingManager. The collection's constructors only forward to the base table, using an
' empty sort when none is given, and ItemByPk finds a row by its Guid key. Each PriceSource
' property maps one column through GetRowValue and SetRowValue, with some getters passing a
' default argument. Key, DateEdited and UserEdited have no setter. The save hooks Validating,
' DeleteReferenceData and SaveReferenceData all return True, so the row type adds no checks or
' dependent-data handling of its own.
Imports Gallanix.Dal
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Represent the basic information to a pricesource, where the pricesource comes from
''' </summary>
<System.ComponentModel.DisplayName("Rechnungsaufteilungen")>
<System.ComponentModel.Description("Tabelle: " & "tblPriceSources" & ". Table deinition how invoices are prepared by customer " &
                                   "like all by Adress, all by places, all by object.")>
<Ixtelix.Data.GridEditable(True)>
<Ixtelix.Data.EntityClassMetadata(
 TableName:="tblPriceSources",
 DataTableName:="PriceSources",
 ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
 FilteringOnServer:=True)>
Public Class PriceSources
   Inherits Gallanix.Dal.Table(Of PriceSource, PricingManager)

   ''' <summary>
   ''' Loads with the base table's defaults. The noLoadData overload below passes its flag straight
   ''' to the base.
   ''' </summary>
   Friend Sub New(manager As PricingManager)
      MyBase.New(manager)
   End Sub
   Friend Sub New(manager As PricingManager, noLoadData As Boolean)
      MyBase.New(manager, noLoadData)
   End Sub
   ''' <summary>
   ''' Filter and sort go straight to the base, with no getList delegate.
   ''' </summary>
   Friend Sub New(manager As PricingManager,
                  filterExpression As String,
                  sort As String)
      MyBase.New(manager, Nothing, filterExpression, sort)
   End Sub

   ''' <summary>
   ''' Without a sort argument an empty sort string is used, unlike PriceListDets, which falls back
   ''' to a column list.
   ''' </summary>
   Friend Sub New(manager As PricingManager,
                  filterExpression As String)
      MyBase.New(manager, Nothing, filterExpression, "")
   End Sub

   ''' <summary>
   ''' Builds the table from a delegate producing PriceSource rows, with another PriceSources as
   ''' source list.
   ''' </summary>
   Friend Sub New(manager As PricingManager,
                  getList As System.Func(Of IEnumerable(Of PriceSource)),
                  sort As String,
                  sourceList As PriceSources)
      MyBase.New(manager, getList, sort, sourceList)
   End Sub
   Friend Sub New(manager As PricingManager,
                  getList As System.Func(Of IEnumerable(Of PriceSource)),
                  sourceList As PriceSources)
      ' Same as above with an empty sort string.
      MyBase.New(manager, getList, "", sourceList)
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
   Public Function ItemByPk(key As System.Guid) As PriceSource
      ' Returns Nothing for an empty list or when no key matches. If keys repeat, the first row in
      ' list order wins.
      If Me.Count <= 0 Then Return Nothing
      Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
   End Function

End Class


''' <summary>
''' Row type for one price source. Its class metadata repeats the collection's table name,
''' data-table name, conflict option and server filtering.
''' </summary>
<System.ComponentModel.DisplayName("Rechnungsaufteilungen")>
<System.ComponentModel.Description("Tabelle: " & "tblPriceSources" & ". Table deinition how invoices are prepared by customer " &
                                   "like all by Adress, all by places, all by object.")>
<Ixtelix.Data.GridEditable(True)>
<Ixtelix.Data.EntityClassMetadata(
 TableName:="tblPriceSources",
 DataTableName:="PriceSources",
 ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
 FilteringOnServer:=True)>
Public Class PriceSource
   Inherits Ixtelix.Data.DataRowObject(Of PricingManager)


   ''' <summary>
   ''' Field: Key
   ''' </summary>
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="Key",
       IsPrimaryKey:=True,
       NoFilter:=True,
       NoSearch:=True,
       Usage:=Ixtelix.Data.Usage.Hidden)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "Key" & ". " &
                                     "<caption=" & "Key" & "> " &
                                     "<fielduse=hidden> " &
                                     "<prompt=> " &
                                     "<sort=1>")>
   <Display(
       Name:="Key",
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
   ''' Field: ShortCode
   ''' </summary>
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="ShortCode",
       Usage:=Ixtelix.Data.Usage.Edit,
       MaxLength:=2)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "ShortCode" & ". " &
                                     "<caption=Kurztext> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Kurztext / Code> " &
                                     "<sort=2>")>
   <Display(
       Name:="Kurztext",
       ShortName:="Kurztext",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=2,
       Prompt:="Kurztext / Code")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Kurztext")>
   Public Property ShortCode As String
      Get
         ' Passes "" as GetRowValue's default argument. ToString returns this value.
         Return Me.GetRowValue(Of String)("ShortCode", "")
      End Get
      Set(value As String)
         ' No length check happens in this setter. The two-character limit is only declared in the
         ' metadata attribute.
         Me.SetRowValue(Of String)("ShortCode", value)
      End Set
   End Property

   ''' <summary>
   ''' Field: LongText
   ''' </summary>
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="LongText",
       Usage:=Ixtelix.Data.Usage.Edit,
       MaxLength:=100)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "LongText" & ". " &
                                     "<caption=Langtext> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Beschreibung> " &
                                     "<sort=3>")>
   <Display(
       Name:="Langtext",
       ShortName:="Langtext",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=3,
       Prompt:="Beschreibung")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Langtext")>
   Public Property LongText As String
      Get
         ' Unlike ShortCode, no default is passed, so what an empty column yields depends on
         ' GetRowValue.
         Return Me.GetRowValue(Of String)("LongText")
      End Get
      Set(value As String)
         ' Writes the value as given. The 100-character limit appears only in the metadata.
         Me.SetRowValue(Of String)("LongText", value)
      End Set
   End Property


   ''' <summary>
   ''' Field: Notes
   ''' </summary>
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="Notes",
       Usage:=Ixtelix.Data.Usage.Edit,
       MaxLength:=1000)>
   <Editable(True)>
   <System.ComponentModel.Description("Feld: " & "Notes" & ". " &
                                     "<caption=Bemerkungen> " &
                                     "<fielduse=edit> " &
                                     "<prompt=Bemerkungen> " &
                                     "<sort=4>")>
   <Display(
       Name:="Bemerkungen",
       ShortName:="Bemerkungen",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=4,
       Prompt:="Bemerkungen")>
   <System.ComponentModel.Browsable(True)>
   <System.ComponentModel.DisplayName("Bemerkungen")>
   Public Property Notes As String
      Get
         ' Same pattern as LongText, with a 1000-character limit declared in the metadata.
         Return Me.GetRowValue(Of String)("Notes")
      End Get
      Set(value As String)
         Me.SetRowValue(Of String)("Notes", value)
      End Set
   End Property

   ''' <summary>
   ''' Field: DateEdited
   ''' </summary>
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="DateEdited",
       Usage:=Ixtelix.Data.Usage.View)>
   <Editable(False)>
   <System.ComponentModel.Description("Feld: " & "DateEdited" & ". " &
                                     "<caption=Aenderungsdatum> " &
                                     "<fielduse=view> " &
                                     "<prompt=Aenderungsdatum> " &
                                     "<sort=6>")>
   <Display(
       Name:="Aenderungsdatum",
       ShortName:="Aenderungsdatum",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=6,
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
   <Ixtelix.Data.EntityMemberMetadata(
       FieldName:="UserEdited",
       MaxLength:=25,
       Usage:=Ixtelix.Data.Usage.View)>
   <Editable(False)>
   <System.ComponentModel.Description("Feld: " & "UserEdited" & ". " &
                                     "<caption=Erfasser> " &
                                     "<fielduse=view> " &
                                     "<prompt=Erfasser> " &
                                     "<sort=7>")>
   <Display(
       Name:="Erfasser",
       ShortName:="Erfasser",
       AutoGenerateField:=True,
       AutoGenerateFilter:=True,
       Order:=7,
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
   Public ReadOnly Property Myself As PriceSource
      Get
         ' Exposes the row object itself as a browsable, read-only property value.
         Return Me
      End Get
   End Property

   Public Overrides Function ToString() As String
      ' Shows the short code, so a row without one shows the getter's "" default.
      Return Me.ShortCode
   End Function

   Protected Overrides Function Validating() As Boolean
      ' Accepts every row. No field rules are checked here.
      Return True
   End Function

   Protected Overrides Function DeleteReferenceData() As Boolean
      ' Reports success without deleting any related data.
      Return True
   End Function

   Protected Overrides Function SaveReferenceData() As Boolean
      ' Reports success without saving any related data.
      Return True
   End Function

End Class
