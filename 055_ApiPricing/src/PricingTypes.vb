' Defines the typed collection of pricing types bound to tblPricingTypes through its class
' metadata. The manager constructs it with optional filter, sort or list-source arguments, and
' rows are found by primary key with ItemByPk. PricingBaseDet resolves its PriceType by searching
' Manager.PricingTypes on Key.
Imports System.ComponentModel

Imports Ixtelix.Data
Imports Gallanix.Dal
Imports Api.Common


#Region "PricingTypes"
''' <summary>
''' Tyble which stores different pricing types
''' Either it is a keyword like:
''' - adr='price from adress
''' - art='price from artikel
''' or it is a name of a defined pricelist
''' Tabelle: tblPricingTypes
''' </summary>
<Description("Tabelle: tblPricingTypes. Tyble which stores different pricing types " &
             "Either it is a keyword like: " &
             "adr=price from adress " &
             "art=price from artikel " &
             "or it is a name of a defined pricelist"),
 DisplayName("Preistypen"),
 GridEditable(True), EntityClassMetadata(TableName:="tblPricingTypes", DataTableName:="PricingTypes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PricingTypes
  Inherits Table(Of PricingType, PricingManager)

#Region "Constructors"
  ''' <summary>
  ''' Every constructor is Friend and forwards to the Table base. The filter and sort variants pass
  ''' Nothing as the list source.
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager)
    MyBase.New(manager)

  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub
  ''' <summary>
  ''' These overloads take their rows from getList, with sourceList passed along. The shorter one
  ''' passes "" as the sort.
  ''' </summary>
  Friend Sub New(ByVal manager As PricingManager, ByVal getList As Func(Of IEnumerable(Of PricingType)), ByVal sort As String, ByVal sourceList As PricingTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub
  Friend Sub New(ByVal manager As PricingManager, ByVal getList As Func(Of IEnumerable(Of PricingType)), ByVal sourceList As PricingTypes)
    MyBase.New(manager, getList, "", sourceList)
  End Sub


#End Region

  ''' <summary>
  ''' Reference to the Manager
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property PricingManager() As PricingManager
    Get
      ' Returns the same object as Manager. The Obsolete attribute with False gives callers only a
      ' compiler warning.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' An empty collection returns Nothing at once. Otherwise a linear scan returns the first type
  ''' whose Key matches, or Nothing if none does.
  ''' </summary>
  Public Function ItemByPk(ByVal key As Guid) As PricingType
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault)
  End Function

End Class

#End Region
