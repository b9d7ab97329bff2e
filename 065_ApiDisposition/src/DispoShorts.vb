' Wraps the tblDispoShort table as a typed list of DispoShort rows owned by a DispositionManager,
' passing each constructor's filter expression and sort order to the base Table class. The parent
' constructors filter on a DispoOrderType or DispoPrio key and record that parent, which
' InsertItemCore later reads to stamp new rows. ItemByPk finds a loaded row by its Guid key.
Imports System.ComponentModel
Imports Ixtelix.Data

<GridEditable(False)> _
<DisplayName("")> _
<Description("Tabelle: tblDispoShort. tablöe for temporary entry in a short form for dispo orders which have to be later to be change to a correct dispo order")> _
<EntityClassMetadata(TableName:="tblDispoShort", DataTableName:="DispoShort", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class DispoShorts
  Inherits Gallanix.Dal.Table(Of DispoShort, DispositionManager)

#Region "constructors"

  Public Sub New(parent As DispositionManager, fromDate As Date, toDate As Date)
    ' Rows are sorted by Placedate.
    MyBase.New(parent, CreateFilter(fromDate, toDate), "Placedate")
  End Sub

  ''' <summary>
  ''' Builds a half-open range on Placedate, from the start of fromDate up to but not including
  ''' midnight after toDate. Both bounds drop the time part and use the invariant short date
  ''' pattern, so the text does not depend on the current culture.
  ''' </summary>
  Private Shared Function CreateFilter(fromDate As Date, toDate As Date) As String
    Dim fltr As New System.Text.StringBuilder
    fltr.Append("(Placedate >= '")
    fltr.Append(fromDate.Date.ToString(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern, System.Globalization.DateTimeFormatInfo.InvariantInfo))
    fltr.Append("' AND ")
    fltr.Append("Placedate < '")
    ' Adding one day to toDate's date lets the strict less-than cover the whole last day, so a
    ' toDate at 14:30 still includes rows up to the end of that day.
    fltr.Append(toDate.Date.AddDays(1).ToString(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat.ShortDatePattern, System.Globalization.DateTimeFormatInfo.InvariantInfo))
    fltr.Append("')")
    Return fltr.ToString
  End Function

  Public Sub New(parent As DispositionManager, noLoadData As Boolean, tmp As Object)
    MyBase.New(parent, noLoadData)
  End Sub

  Friend Sub New(manager As DispositionManager)
    MyBase.New(manager)
  End Sub


  Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As DispositionManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoShort)), sort As String, sourceList As DispoShorts)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of DispoShort)), sourceList As DispoShorts)
    MyBase.New(manager, getList, "", sourceList)
  End Sub
#End Region

#Region "public properties"

#Region "related - realtion1"

  Friend ReadOnly Property DispoOrderType() As DispoOrderType
    Get
      Return GetParentObj(Of DispoOrderType)("DispoOrderType")
    End Get
  End Property

  Friend Sub New(manager As DispositionManager, dispoOrderType As DispoOrderType)
    ' SetParentObj stores the parent under "DispoOrderType", the name the property above and
    ' InsertItemCore read back.
    MyBase.New(manager, Nothing, "([DispoOrderTypeKey] = '" & dispoOrderType.Key.ToString & "')", "")
    SetParentObj("DispoOrderType", dispoOrderType)
  End Sub
#End Region

#Region "related - realtion2"

  Friend ReadOnly Property DispoPrio() As DispoPrio
    Get
      Return GetParentObj(Of DispoPrio)("DispoPrio")
    End Get
  End Property

  Friend Sub New(manager As DispositionManager, dispoPrio As DispoPrio)
    ' Same pattern as the DispoOrderType constructor, keyed on "DispoPrio".
    MyBase.New(manager, Nothing, "([DispoPrioKey] = '" & dispoPrio.Key.ToString & "')", "")
    SetParentObj("DispoPrio", dispoPrio)
  End Sub
#End Region

#End Region

#Region "obsolete public properties"

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
      "Please use the ""Manager"" property from now on!")> _
  <System.ComponentModel.Browsable(False)> _
  <System.ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property DispositionManager() As DispositionManager
    Get
      Return Manager
    End Get
  End Property

#End Region

#Region "public methods"

  Public Function ItemByPk(key As Guid) As DispoShort
    ' Returns Nothing for an empty list, otherwise the first item whose key equals the given one,
    ' found by a linear scan.
    Return If(Count <= 0, Nothing, Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function

#End Region

#Region "methods"
  ''' <summary>
  ''' Stamping the parent keys keeps rows added to a parent-filtered list within that list's filter.
  ''' Null items pass to the base unchanged.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(index As Integer, item As DispoShort)
    If item IsNot Nothing Then
      If DispoOrderType IsNot Nothing Then item.DispoOrderTypeKey = DispoOrderType.Key
      If DispoPrio IsNot Nothing Then item.DispoPrioKey = DispoPrio.Key
    End If
    MyBase.InsertItemCore(index, item)
  End Sub

#End Region

End Class
