' Wraps tblSalutCodes rows as a typed Table collection of SalutCode items owned by an
' AddressManager. The constructors either load by the base's defaults, filter and sort the rows,
' or clone them from a getList delegate and source collection. The two lookups search the items
' already held in memory, one by the Guid primary key and one by the SCode value.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Anredecodes"),
Description("Tabelle: tblSalutCodes. Salutationcodes for contacts like g1=Herr g2=Frau g6=Herr Dr. Prof. e1=Mister e3=Miss"),
GridEditable(true),
EntityClassMetadata(TableName:="tblSalutCodes", DataTableName:="SalutCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class SalutCodes
    Inherits Table(Of SalutCode, Api.Address.AddressManager)

#Region "Constructor"
    ''' <summary>
    ''' Passes only the manager, so loading follows the base Table's defaults.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String, ByVal sort As String)
        ' Nothing goes in as getList, so the rows are selected by the filter expression and sort.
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
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of SalutCode)), ByVal sort As String, ByVal sourceList As SalutCodes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of SalutCode)), ByVal sourceList As SalutCodes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The obsolete flag is False, so callers get only a warning. The property returns Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
        "Please use the ""Manager"" property from now on!", False), _
        Browsable(False), _
        [ReadOnly](True)> _
    Public ReadOnly Property AddressManager() As Api.Address.AddressManager
        Get
            Return Manager
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns the first item whose Key equals the given Guid. The result is Nothing when the
    ''' collection is empty or no item matches.
    ''' </summary>
    Public Function ItemByPk(ByVal key As System.Guid) As SalutCode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function
    ''' <summary>
    ''' Compares SCode with an ordinal, case-sensitive string test, so "g1" does not find "G1". The
    ''' first match wins, and Nothing is returned if there is none.
    ''' </summary>
    Public Function ItemByUk(ByVal sCode As String) As SalutCode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.SCode, sCode)).FirstOrDefault
    End Function
#End Region

End Class
