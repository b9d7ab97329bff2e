Imports System.ComponentModel
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Waagen- und Wägedaten (Kehrichtarten, Leerungen)
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
<DisplayName("BalanceManager")>
Public Class BalanceManager
  Inherits BaseManager(Of GallanixDataSet)
  Implements Api.Common.IBalanceManager

  Private ReadOnly _application As Api.Common.IApplication

  Public Sub New(application As Api.Common.IApplication)
    MyBase.New(GallanixDataSet.GetInstance)
    _application = application
  End Sub

  Public ReadOnly Property Application As Api.Common.IApplication Implements Api.Common.IBalanceManager.Application
    Get
      Return _application
    End Get
  End Property

  Public Property CurrentUser As String Implements Api.Common.IBalanceManager.CurrentUser
    Get
      Return DS.CurrentUser
    End Get
    Set(value As String)
      DS.CurrentUser = value
    End Set
  End Property

  Public Property CompanyNr As Integer Implements Api.Common.IBalanceManager.CompanyNr
    Get
      Return DS.CompanyNr
    End Get
    Set(value As Integer)
      DS.CompanyNr = value
    End Set
  End Property

  Public Property FinYearNr As Integer Implements Api.Common.IBalanceManager.FinYearNr
    Get
      Return DS.FinYearNr
    End Get
    Set(value As Integer)
      DS.FinYearNr = value
    End Set
  End Property

  ''' <summary>
  ''' Each table is built on first access and kept under its name.
  ''' </summary>
  Private Function GetTable(Of T)(name As String, create As Func(Of T)) As T
    If GetCollection(name) Is Nothing Then SetCollection(name, create())
    Return DirectCast(GetCollection(name), T)
  End Function

  Public ReadOnly Property WasteTypes As WasteTypes
    Get
      Return GetTable("WasteTypes", Function() New WasteTypes(Me))
    End Get
  End Property
  Public ReadOnly Property WasteTypesNld(noLoadData As Boolean) As WasteTypes
    Get
      Return GetTable("WasteTypesNld", Function() New WasteTypes(Me, noLoadData))
    End Get
  End Property

  ''' <summary>All weighings, deleted ones included.</summary>
  Public ReadOnly Property WasteDatas As WasteDatas
    Get
      Return GetTable("WasteDatas", Function() New WasteDatas(Me))
    End Get
  End Property

  ''' <summary>The weighings deleted with a remark (Deleted = 1).</summary>
  Public ReadOnly Property WasteDatasDeleted As WasteDatas
    Get
      Return GetTable("WasteDatasDeleted", Function() New WasteDatas(Me, "[Deleted] = 1", "[Date] DESC, [Time] DESC"))
    End Get
  End Property

  ''' <summary>
  ''' The weighings of the days from fromDate to toDate (both whole days), deleted ones included;
  ''' a new list on each call.
  ''' </summary>
  Public Function GetWasteDatas(fromDate As Date, toDate As Date) As WasteDatas
    Dim filter As String = String.Format("[Date] >= {0} AND [Date] < {1}",
                                         SqlGetValueString(fromDate.Date, GetType(Date)),
                                         SqlGetValueString(toDate.Date.AddDays(1), GetType(Date)))
    Return New WasteDatas(Me, filter, "[Date], [Time]")
  End Function

  ''' <summary>Average rounded net weight of the container number's weighings that count for averages; 0 when none.</summary>
  Public Function GetAverageWeightByObjectNbr(objectNbr As String) As Single
    Return GetAverageWeight("ObjectNbr", objectNbr)
  End Function

  ''' <summary>Average rounded net weight of the area's weighings that count for averages; 0 when none.</summary>
  Public Function GetAverageWeightByArea(areaCode As String) As Single
    Return GetAverageWeight("AreaCode", areaCode)
  End Function

  ''' <summary>Average rounded net weight of the waste type's weighings that count for averages; 0 when none.</summary>
  Public Function GetAverageWeightByWasteType(wasteTypeKey As String) As Single
    Return GetAverageWeight("WasteTypeKey", wasteTypeKey)
  End Function

  ''' <summary>
  ''' Weighings not deleted (a Deleted never set counts as not deleted) and flagged AVRStatus
  ''' (merged, estimated and "Err" weighings are not).
  ''' </summary>
  Private Function GetAverageWeight(fieldName As String, value As String) As Single
    If String.IsNullOrWhiteSpace(value) Then Return 0
    Dim sql As String = String.Format("SELECT AVG([NetWheightRnd]) FROM [tblWasteData] WHERE [{0}] = {1} AND [AVRStatus] = 1 AND COALESCE([Deleted], 0) = 0",
                                      fieldName, SqlGetValueString(value, GetType(String)))
    Dim result As Object = DS.ExecuteScalar(sql)
    If result Is Nothing OrElse IsDBNull(result) Then Return 0
    Return CSng(result)
  End Function

  ''' <summary>
  ''' Loads the tables of this manager again; without force, a table not loaded yet stays so until
  ''' its next use. False when one of them fails to load.
  ''' </summary>
  Public Function TryRequeryCollections(force As Boolean) As Boolean
    Dim isOk As Boolean = True
    For Each name In {"WasteTypes", "WasteDatas", "WasteDatasDeleted"}
      Dim table As Object = GetCollection(name)
      If table Is Nothing Then Continue For
      Try
        table.Requery(force)
      Catch ex As Exception
        System.Diagnostics.Trace.WriteLine("TryRequeryCollections: " & ex.Message)
        isOk = False
      End Try
    Next
    Return isOk
  End Function

#Region "IBalanceManager"
  Private ReadOnly Property IBalanceManager_WasteTypes As IDataTableObject Implements Api.Common.IBalanceManager.WasteTypes
    Get
      Return WasteTypes
    End Get
  End Property
  Private ReadOnly Property IBalanceManager_WasteTypesNld(noLoadData As Boolean) As IDataTableObject Implements Api.Common.IBalanceManager.WasteTypesNld
    Get
      Return WasteTypesNld(noLoadData)
    End Get
  End Property
#End Region

End Class
