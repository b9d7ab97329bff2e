Imports System.ComponentModel
Imports Ixtelix.Data

<GridEditable(True)> _
<DisplayName("Aktivitäten")> _
<Description("Tabelle: tblTodos. Table for storing todo comments entered by different users")> _
<EntityClassMetadata(TableName:="tblTodos", DataTableName:="Todos", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class Todos
  Inherits Gallanix.Dal.Table(Of Todo, DispositionManager)

#Region "constructors"
  Public Sub New(parent As DispositionManager, noLoadData As Boolean, tmp As Object)
    MyBase.New(parent, noLoadData)
  End Sub

  Friend Sub New(manager As DispositionManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(manager As DispositionManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  ''' <summary>
  ''' Passes Nothing in the base's getList position, so rows come from the filter expression rather
  ''' than a delegate.
  ''' </summary>
  Friend Sub New(manager As DispositionManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(manager As DispositionManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of Todo)), sort As String, sourceList As Todos)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(manager As DispositionManager, getList As Func(Of IEnumerable(Of Todo)), sourceList As Todos)
    MyBase.New(manager, getList, "", sourceList)
  End Sub
#End Region

#Region "public properties"

#Region "related - realtion1"

  Friend ReadOnly Property TodoType() As TodoType
    Get
      Return GetParentObj(Of TodoType)("TodoType")
    End Get
  End Property


  Friend Sub New(manager As DispositionManager, todoType As TodoType)
    MyBase.New(manager, Nothing, "([TodoTypeKey] = '" & todoType.Key.ToString & "')", "")
    SetParentObj("TodoType", todoType)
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

  ''' <summary>
  ''' Linear scan where the first match wins. Returns Nothing when the list is empty or no key
  ''' matches. Object.Equals keeps a Nothing key from throwing.
  ''' </summary>
  Public Function ItemByPk(key As Guid) As Todo
    Return If(Count <= 0, Nothing, Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function

#End Region

#Region "methods"
  Protected Overrides Sub InsertItemCore(index As Integer, item As Todo)
    ' Items inserted into a parent-bound list take the parent's key, so they match the list's
    ' filter; without a parent the key is left unchanged.
    If item IsNot Nothing AndAlso TodoType IsNot Nothing Then item.TodoTypeKey = TodoType.Key
    MyBase.InsertItemCore(index, item)
  End Sub

#End Region

End Class
