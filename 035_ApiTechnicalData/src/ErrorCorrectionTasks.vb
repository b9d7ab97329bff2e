' Holds a typed list of ErrorCorrectionTask rows from tblErrorCorrectionTasks, loaded through the
' base Table with an optional filter and, unless another order is given, the Sort column as order.
' Two constructors scope the list to one Protocol or one ScanedObjectItem by building a key filter
' and recording that parent. InsertItemCore then stamps the parent key onto every task inserted
' into such a list. The lookup helpers scan the loaded items in memory.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Aufgaben zur Fehlerkorrektur"),
 Description("Tabelle: tblErrorCorrectionTasks. Error Correction Tasks after import Mobile data."),
 GridEditable(False),
 EntityClassMetadata(TableName:="tblErrorCorrectionTasks", DataTableName:="ErrorCorrectionTasks", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Sort")>
Public Class ErrorCorrectionTasks
  Inherits Table(Of ErrorCorrectionTask, TechnicalDataManager)

#Region "... Init   ..."


  Friend Sub New(ByVal manager As TechnicalDataManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
    ' Same as the previous overload, with "Sort" as the fixed order.
    MyBase.New(manager, Nothing, filterExpression, "Sort")
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As Func(Of IEnumerable(Of ErrorCorrectionTask)), ByVal sort As String,
                 ByVal sourceList As ErrorCorrectionTasks)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As Func(Of IEnumerable(Of ErrorCorrectionTask)),
                 ByVal sourceList As ErrorCorrectionTasks)
    MyBase.New(manager, getList, "Sort", sourceList)
  End Sub

#Region "... reftyp..."
  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal protocol As Protocol)
    ' Builds a filter such as ([ProtocolKey] = '<guid>') from the parent key; a Nothing protocol
    ' throws here when .Key is read. The parent is then stored under "Protocol" for the Protocol
    ' property and InsertItemCore.
    MyBase.New(manager, Nothing, "([ProtocolKey] = '" & protocol.Key.ToString() & "')", "Sort")
    SetParentObj("Protocol", protocol)
  End Sub

  Friend Sub New(ByVal manager As TechnicalDataManager, ByVal scanedObjectItem As ScanedObjectItem)
    ' Same scheme keyed on ScanedObjItmKey, with the parent stored under "ScanedObjItm".
    MyBase.New(manager, Nothing, "([ScanedObjItmKey] = '" & scanedObjectItem.Key.ToString() & "')", "Sort")
    SetParentObj("ScanedObjItm", scanedObjectItem)
  End Sub
#End Region ' ... reftyp...

#End Region ' ... Init   ...

#Region "... Properties ..."

  Friend ReadOnly Property Protocol As Protocol
    Get
      ' Filled by the protocol-scoped constructor; InsertItemCore reads it.
      Return MyBase.GetParentObj(Of Protocol)("Protocol")
    End Get
  End Property

  Friend ReadOnly Property ScanedObjItm As ScanedObjectItem
    Get
      Return MyBase.GetParentObj(Of ScanedObjectItem)("ScanedObjItm")
    End Get
  End Property

  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                   "Please use the ""Manager"" property from now on!", False), Browsable(False), [ReadOnly](True)>
  Public ReadOnly Property TechnicalDataManager As TechnicalDataManager
    Get
      Return Me.Manager
    End Get
  End Property

  Public Overloads Function FindBy(ByVal scanedObjItmKey As Guid) As ErrorCorrectionTask
    ' Comparing a Guid with Nothing tests for Guid.Empty, so an empty key returns Nothing at once,
    ' as does an empty list; otherwise the first task in list order with that scanned-object key
    ' is returned.
    If scanedObjItmKey = Nothing Then Return Nothing
    If Me.Count = 0 Then Return Nothing
    Return Me.Where(Function(itm) itm.ScanedObjItmKey = scanedObjItmKey).FirstOrDefault
  End Function

  Friend Overloads Function FindBy(ByVal tourKey As Guid, ByVal tourAdrKey As Guid) As ErrorCorrectionTask
    If tourKey = Nothing Then Return Nothing
    If tourAdrKey = Nothing Then Return Nothing
    If Me.Count = 0 Then Return Nothing
    ' Matches through each task's ScanedObjItm navigation property, which may trigger a manager
    ' lookup per task. Tasks whose scanned object cannot be resolved are skipped, and the first
    ' match in list order wins.
    Return Me.Where(Function(itm) itm.ScanedObjItm IsNot Nothing _
                    AndAlso itm.ScanedObjItm.TourKey = tourKey _
                    AndAlso itm.ScanedObjItm.TourToAdrKey = tourAdrKey).FirstOrDefault
  End Function

#End Region ' ... Properties ...

#Region "... Indexer  ..."

  Public Overloads Function ItemByPk(ByVal key As Guid) As ErrorCorrectionTask
    If Me.Count <= 0 Then Return Nothing
    ' Object.Equals boxes both Guids and compares their values, so a task with the same key
    ' matches; the first one found is returned.
    Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

#End Region ' ... Indexer  ...

#Region "... Methods..."

  Public Function Exists(ByVal scanedObjItmKey As Guid) As Boolean
    ' An empty key or empty list gives False; otherwise the result is True when at least one task
    ' refers to the scanned object.
    If scanedObjItmKey = Nothing Then Return False
    If Me.Count = 0 Then Return False
    Return Me.Where(Function(itm) itm.ScanedObjItmKey = scanedObjItmKey).Count > 0
  End Function

#End Region ' ... Methods...

#Region "... Overridings ..."

  ''' <summary>
  ''' Erweitert auf Setzen von ReferenceKey und Referenztyp
  ''' </summary>
  Protected Overrides Sub InsertItemCore(index As Integer, item As ErrorCorrectionTask)
    ' A Nothing item is passed to the base unchanged. For a parent-scoped list, the parent key
    ' overwrites whatever key the item carried, so a task added to a protocol's list belongs to
    ' that protocol; unscoped lists leave the item as it is.
    If item IsNot Nothing Then
      If Protocol IsNot Nothing Then item.ProtocolKey = Protocol.Key
      If ScanedObjItm IsNot Nothing Then item.ScanedObjItmKey = ScanedObjItm.Key
    End If
    MyBase.InsertItemCore(index, item)
  End Sub

#End Region ' ... Overridings ...

End Class
