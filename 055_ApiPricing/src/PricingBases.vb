' Provides the collection of pricing schemes stored in tblPricingBase, built only by friend code
' for a PricingManager. Its constructors forward to the generic Table base in the same pattern as
' PriceListTypes: default, without loading data, filtered with an optional sort, or from a getList
' delegate with a source list. ItemByPk looks up a single scheme by its Guid key.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' Tabelle: tblPricingBase
''' Table of different Pricing schemes or Pricingorders
''' </summary>
<DisplayName("Preisschema")>
<Description("Tabelle: tblPricingBase. Table of different Pricing schemes or Pricingorders")>
<EntityClassMetadataAttribute(TableName:="tblPricingBase", DataTableName:="PricingBase", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class PricingBases
  Inherits Table(Of PricingBase, PricingManager)

  ''' <summary>
  ''' Creates the table with the base class's default loading behaviour for the given Manager.
  ''' </summary>
  Friend Sub New(manager As PricingManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As PricingManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As PricingManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As PricingManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(manager As PricingManager, getList As Func(Of IEnumerable(Of PricingBase)), sort As String, sourceList As PricingBases)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As PricingManager, getList As Func(Of IEnumerable(Of PricingBase)), sourceList As PricingBases)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  ''' <summary>
  ''' Bitte verwenden Sie ab sofort das Property "Manager"!
  ''' Please use the "Manager" property from now on!
  ''' </summary>
  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
  Public ReadOnly Property PricingManager As PricingManager
    Get
      Return Manager
    End Get
  End Property

  ''' <summary>
  ''' Returns the scheme whose Key equals the given Guid, or Nothing for an empty table or no match.
  ''' With duplicate keys, the first match wins.
  ''' </summary>
  Public Function ItemByPk(key As Guid) As PricingBase
    Return If(Count <= 0, Nothing, Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function

End Class
