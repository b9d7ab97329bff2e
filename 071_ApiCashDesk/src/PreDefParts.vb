' Holds the predefined parts shown per cash device, optionally grouped by PartGrpName, with the
' same filter, parent and key-stamping pattern used for journal records. SortNbr order is
' maintained in two steps. RefreshSortNbrs shifts neighbouring parts when one part moves from an
' old number to a new one, then calls NewCountForSortNbr. NewCountForSortNbr renumbers every part
' of that device from 1 with no gaps, keeping each named group in one contiguous block. The
' _sortingInProgress flag blocks nested runs while a pass is active.
Imports System.ComponentModel
Imports Api.Parts
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Kassen-Artikel zuordnung")>
<Description("Tabelle: tblPreDefParts. Table for definition of predefined parts used at the parts tab in the cash device screen" & vbTab _
              & " If groupnig name is used the the records should be shown below this group name... all without a groupname at the beginning.")>
<GridEditable(False)>
<EntityClassMetadata( _
    TableName:="tblPreDefParts", _
    DataTableName:="PreDefParts", _
    ConflictOption:=ConflictOption.OverwriteChanges, _
    FilteringOnServer:=True)>
Public Class PreDefParts
  Inherits Table(Of PreDefPart, CashDeskManager)
  '----------------------------------------
  Friend Sub New(manager As CashDeskManager)
    MyBase.New(manager)
  End Sub
  Friend Sub New(manager As CashDeskManager, noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  Friend Sub New(manager As CashDeskManager, filterExpression As String, sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  Friend Sub New(manager As CashDeskManager, filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub
  Friend Sub New(manager As CashDeskManager, getList As Func(Of IEnumerable(Of PreDefPart)), sort As String, sourceList As PreDefParts)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub
  Friend Sub New(manager As CashDeskManager, getList As Func(Of IEnumerable(Of PreDefPart)), sourceList As PreDefParts)
    MyBase.New(manager, getList, "", sourceList)
  End Sub
  '-------------------------------------------------------
  Friend Sub New(manager As CashDeskManager, cashDevice As CashDevice)
    ' Scopes the list to one device, exactly as the journal list does; a device of Nothing throws
    ' here.
    MyBase.New(manager, Nothing, "([CashDeviceKey] = '" & cashDevice.Key.ToString & "')", "")
    ' The name must match the one read by the CashDevice property.
    Me.SetParentObj("CashDevice", cashDevice)
  End Sub
  '----------------------------------------------------------
  Friend ReadOnly Property CashDevice As CashDevice
    Get
      Return MyBase.GetParentObj(Of CashDevice)("CashDevice")
    End Get
  End Property
  '-------------------------------------------------------------
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf _
            & "Please use the ""Manager"" property from now on!")>
  <Browsable(False)> <[ReadOnly](True)>
  Public ReadOnly Property CashDeskManager As CashDeskManager
    Get
      Return MyBase.Manager
    End Get
  End Property
  '-----------------------------------------------------------
  Public Function ItemByPk(key As Guid) As PreDefPart
    Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
  End Function
  '-------------------------------------------------------------------------------------------------
  Protected Overrides Sub InsertItemCore(index As Integer, item As PreDefPart)
    ' Stamps the parent device key before the base insert, but only in device-scoped lists.
    If item IsNot Nothing AndAlso Me.CashDevice IsNot Nothing Then
      item.CashDeviceKey = Me.CashDevice.Key
    End If
    MyBase.InsertItemCore(index, item)
  End Sub
  '-----------------------------------------
  Public Sub New(parent As CashDeskManager, list As IEnumerable(Of PreDefPart))
    ' Builds the collection from an existing sequence, with an empty string passed as the third
    ' base argument.
    MyBase.New(parent, list, "")
  End Sub
  '------------------------------------------
  Public Function Find(key As Guid) As PreDefPart
    ' Same result as ItemByPk, without the empty-collection shortcut; returns Nothing when no key
    ' matches.
    Return Me.Where(Function(itm) Object.Equals(itm.Key, key)) _
                 .FirstOrDefault
  End Function
  '-----------------------------------------
  Public Function FindAllInGroup(groupName As String) As List(Of PreDefPart)
    ' String.Equals compares ordinally and is case-sensitive. Nothing matches no part, as an
    ' unset name reads as "". Parts of every device in the list are searched.
    Return Me.Where(Function(itm) String.Equals(itm.PartGrpName, groupName)).ToList
  End Function
  '----------------------------------------------------------------------------------
  Public Function GetNextSortNbr(cashDeviceKey As Guid) As Integer
    ' Counts the device's parts, not their highest number: with 3 parts the result is 4. It is
    ' correct only while the numbers run 1..n without gaps.
    Return (Me.Where(Function(itm) itm.CashDeviceKey = cashDeviceKey).Count + 1)
  End Function
  '-------------------------------------------
  Private _sortingInProgress As Boolean

  ''' <summary>
  ''' The caller sets the moved part's own SortNbr; this method only shifts the other parts. It does
  ''' nothing if a sorting pass is already running.
  ''' </summary>
  Friend Sub RefreshSortNbrs(preDefPart As PreDefPart, newSortNbr As Integer, oldSortNbr As Integer)
    If preDefPart Is Nothing Then Throw New ArgumentNullException("preDefPart")
    ' A flag set here makes nested calls return without touching the numbers.
    If _sortingInProgress = False Then
      _sortingInProgress = True
      '----------------------------------------------
      Dim list = Me.Where(Function(itm) String.Equals(itm.PartGrpName, preDefPart.PartGrpName) _
                                          AndAlso
                                        itm.CashDeviceKey = preDefPart.CashDeviceKey) _
                   .OrderBy(Function(itm) itm.SortNbr).ToList
      ' Named groups are shifted inside the group first. The device-wide pass follows for all
      ' other parts.
      If Not String.IsNullOrWhiteSpace(preDefPart.PartGrpName) Then
        ' Shifts only members of the same group on the same device.
        Dim grpList = list.Where(Function(grp) String.Equals(grp.PartGrpName, preDefPart.PartGrpName)) _
                       .OrderBy(Function(grp) grp.SortNbr).ToList
        SetSortNbr(preDefPart, grpList, newSortNbr, oldSortNbr)
      End If
      '----------------------------------------------------------------
      list = Me.Where(Function(itm) itm.CashDeviceKey = preDefPart.CashDeviceKey _
                                      AndAlso
                                    (String.IsNullOrWhiteSpace(preDefPart.PartGrpName) _
                                      OrElse Not String.Equals(itm.PartGrpName, preDefPart.PartGrpName))) _
              .OrderBy(Function(itm) itm.SortNbr).ToList
      SetSortNbr(preDefPart, list, newSortNbr, oldSortNbr)
      '------------------------------------------
      _sortingInProgress = False
      ' The flag is cleared first because NewCountForSortNbr skips its work while the flag is set.
      Me.NewCountForSortNbr(preDefPart)
    End If
  End Sub
  ''' <summary>
  ''' Moving from 2 to 5 lowers the parts numbered 3, 4 and 5 to 2, 3 and 4, which frees 5. Moving
  ''' from 5 to 2 raises 2, 3 and 4 to 3, 4 and 5. Equal numbers select no parts. The moved part
  ''' itself is skipped by its key.
  ''' </summary>
  Private Sub SetSortNbr(preDefPart As PreDefPart, partList As List(Of PreDefPart), newSortNbr As Integer, oldSortNbr As Integer)
    If newSortNbr > oldSortNbr Then
      For Each itm In partList.Where(Function(p) p.SortNbr > oldSortNbr And p.SortNbr <= newSortNbr And p.Key <> preDefPart.Key)
        With itm
          .SortNbr -= 1
        End With
      Next
    Else
      For Each itm In partList.Where(Function(p) p.SortNbr < oldSortNbr And p.SortNbr >= newSortNbr And p.Key <> preDefPart.Key)
        With itm
          .SortNbr += 1
        End With
      Next
    End If
  End Sub
  '--------------------------------------------------------------------------
  Public Sub NewCountForSortNbr(preDefPart As PreDefPart)
    ' Does nothing for Nothing or while another pass runs.
    If preDefPart IsNot Nothing AndAlso _sortingInProgress = False Then
      _sortingInProgress = True
      Dim itmList = Me.Where(Function(itm) itm.CashDeviceKey = preDefPart.CashDeviceKey) _
                      .OrderBy(Function(itm) itm.SortNbr) _
                      .ToList
      Dim sortNbr As Integer = 0
      '-------------------------
      GroupSortNbr.Clear()
      For Each itm In itmList
        If Not String.IsNullOrWhiteSpace(itm.PartGrpName) Then
          If Not GroupSortNbr.ContainsKey(itm.PartGrpName) Then
            ' A group is placed where its lowest-numbered member appears. For example, A1, G2, B3,
            ' G5 becomes A1, G2, G3, B4.
            Dim grpList = itmList.Where(Function(grp) grp.PartGrpName = itm.PartGrpName).OrderBy(Function(grp) grp.SortNbr).ToList
            sortNbr += 1
            ' The returned value is the last number given to the group, so the counter continues
            ' directly after the block.
            sortNbr = SetGroupSortNbr(grpList, sortNbr)
            GroupSortNbr.Add(itm.PartGrpName, 1)
          End If
        Else
          ' Ungrouped parts take the next number in their current order.
          sortNbr += 1
          itm.SortNbr = sortNbr
        End If
      Next
      '-------------------------
      _sortingInProgress = False
    End If
  End Sub
  Private GroupSortNbr As New Dictionary(Of String, Integer)
  ''' <summary>
  ''' Numbers the list consecutively from startNbr and returns the last number assigned. An empty
  ''' list would return startNbr - 1, but every list passed here contains at least the current part.
  ''' </summary>
  Private Function SetGroupSortNbr(groupList As List(Of PreDefPart), startNbr As Integer) As Integer
    Dim sortNbr As Integer = startNbr
    For Each itm In groupList
      itm.SortNbr = sortNbr
      sortNbr += 1
    Next
    Return sortNbr - 1
  End Function
  '----------------------------------------------------------------
End Class
'#######################################################################################################################
