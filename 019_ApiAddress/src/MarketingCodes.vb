' Wraps tblMarketingCodes rows as a typed Table collection of MarketingCode items owned by an
' AddressManager. The constructors either load by the base's defaults, filter and sort the rows,
' or clone them from a getList delegate and source collection. ItemByPk searches the items already
' held in memory by their Guid key.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Marketingcodes"),
Description("Tabelle: tblMarketingCodes. coding of adress based on a marketingcode for filtering by mailins, etc."),
GridEditable(true),
EntityClassMetadata(TableName:="tblMarketingCodes", DataTableName:="MarketingCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class MarketingCodes
    Inherits Table(Of MarketingCode, Api.Address.AddressManager)

#Region "Constructor"
    ''' <summary>
    ''' Passes only the manager, so loading follows the base Table's defaults.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager)
        MyBase.New(manager)
    End Sub
    ''' <summary>
    ''' The noLoadData flag goes to the base unchanged, and the base decides whether rows are
    ''' fetched.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String, ByVal sort As String)
        ' Nothing goes in as getList, so the rows are chosen by the filter expression and sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
#End Region

#Region "Constructors for Clones"
    ''' <summary>
    ''' The getList delegate supplies the clone's items, and sourceList names the collection they
    ''' come from.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of MarketingCode)), ByVal sort As String, ByVal sourceList As MarketingCodes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of MarketingCode)), ByVal sourceList As MarketingCodes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The obsolete flag is False, so callers get only a warning. The property returns Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
        "Please use the ""Manager"" property from now on!", False),
        Browsable(False),
        [ReadOnly](True)>
    Public ReadOnly Property AddressManager() As Api.Address.AddressManager
        Get
            Return Manager
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns the first item whose Key equals the given Guid. The result is Nothing when the
    ''' collection is empty or no item matches.
    ''' </summary>
    Public Function ItemByPk(ByVal key As System.Guid) As MarketingCode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

End Class
