' Represents the tblBarcodeTypes table as a typed collection of BarcodeType rows built on the
' Gallanix table base. Every constructor is Friend, so only code in this assembly creates
' instances. They choose between a plain load, an optional skipped load, a filter with or without
' sort, or a delegate that supplies the rows together with a source list. ItemByPk then finds a
' row by its Guid among the rows this instance holds.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Api.Common


<DisplayName("Barcodetypen")>
<DescriptionAttribute("Tabelle: tblBarcodeTypes. " &
                     "Tabel to keep all Barcodeteypes availeable and used in the System")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblBarcodeTypes", DataTableName:="BarcodeTypes",
                     ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
Public Class BarcodeTypes
  Inherits Gallanix.Dal.Table(Of BarcodeType, TechnicalDataManager)

#Region "initialization"

  Friend Sub New(ByVal manager As TechnicalDataManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String,
                 ByVal sort As String)
    ' Passes Nothing as the row delegate along with the filter and sort; the overload below does
    ' the same with an empty sort string.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As Func(Of IEnumerable(Of BarcodeType)),
                 ByVal sort As String, ByVal sourceList As BarcodeTypes)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As Func(Of IEnumerable(Of BarcodeType)),
                 ByVal sourceList As BarcodeTypes)
    ' Same as the overload above but with an empty sort string.
    MyBase.New(manager, getList, "", sourceList)
  End Sub

#End Region

#Region "Reference-Data"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
            "Please use the ""Manager"" property from now on!", False),
   Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
    Get
      Return Me.Manager
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Looks only at rows already held by this instance, so a row left out by a filter or a skipped
  ''' load is not found.
  ''' </summary>
  Public Function ItemByPk(ByVal key As Guid) As BarcodeType
    Dim result As BarcodeType
    ' An empty table returns Nothing without running the query.
    If Me.Count <= 0 Then
      result = Nothing
    Else
      ' Linear scan; Object.Equals compares the boxed Guids by value, and FirstOrDefault yields
      ' Nothing when no row matches.
      result = Where(Function(itm As BarcodeType) Object.Equals(itm.Key, key)).FirstOrDefault
    End If
    Return result
  End Function

End Class
