' Holds the predefined part records of the weighing devices and keeps their SortNbr values in a
' usable order. A collection built for one device filters the table by that device's key, keeps
' the device as its parent and stamps that key on each inserted item. RefreshSortNbrs moves one
' item by shifting its neighbours' numbers through SetSortNbr, first inside its group and then
' across the rest of the device. It then calls NewCountForSortNbr to renumber the device from 1 so
' that each group forms one unbroken block. Both renumbering methods share the _sortingInProgress
' flag, so a nested call made while numbers change does nothing.
Imports System.ComponentModel
Imports Api.CashDesk
Imports Api.Parts
Imports Ixtelix.Data
Imports Gallanix.Dal

<GridEditable(False)> _
<DisplayName("Waage-Artikel zuordnung")> _
<Description("Tabelle: tblPreDefPartsWD. Table for definition of predefined parts used at the parts tab in the weighing device screen" & vbTab & _
          " If groupnig name is used the the records should be shown below this group name... all without a groupname at the beginning.")> _
<EntityClassMetadata(TableName:="tblPreDefPartsWD",  _
            DataTableName:="PreDefPartsWD",  _
            ConflictOption:=ConflictOption.OverwriteChanges,  _
            FilteringOnServer:=True)> _
Public Class PreDefPartsWDs
    Inherits Table(Of PreDefPartsWD, StationaryWeighingManager)

    ''' <summary>
    ''' Set while numbers are being changed; a call to RefreshSortNbrs or NewCountForSortNbr that
    ''' arrives in that time returns at once.
    ''' </summary>
    Private _sortingInProgress As Boolean
    ''' <summary>
    ''' Names of the groups already numbered in the current NewCountForSortNbr pass; the stored
    ''' value is always 1 and only marks the name as seen.
    ''' </summary>
    Dim GroupSortNbr As New Dictionary(Of String, Integer)

#Region "Konstruktoren / Constructors"

    Friend Sub New(manager As StationaryWeighingManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, filterExpression As String, sort As String)
        MyBase.New(manager, filterExpression:=filterExpression, sort:=sort)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, filterExpression As String)
        MyBase.New(manager, filterExpression:=filterExpression)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, getList As Func(Of IEnumerable(Of PreDefPartsWD)), sort As String, sourceList As PreDefPartsWDs)
        MyBase.New(manager, getList:=getList, sort:=sort, sourceList:=sourceList)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, getList As Func(Of IEnumerable(Of PreDefPartsWD)), sourceList As PreDefPartsWDs)
        MyBase.New(manager, getList:=getList, sourceList:=sourceList)
    End Sub
    Friend Sub New(manager As StationaryWeighingManager, weighingDevice As WeighingDevice)
        ' Loads only this device's rows with a filter of the form ([WeighingDeviceKey] = '<key>'),
        ' and stores the device as parent so WeighingDevice and InsertItemCore can use it.
        MyBase.New(manager, filterExpression:=String.Concat("([WeighingDeviceKey] = '", weighingDevice.Key.ToString, "')"))
        SetParentObj(Of WeighingDevice)("WeighingDevice", weighingDevice)
    End Sub

#End Region

    Friend ReadOnly Property WeighingDevice As WeighingDevice
        Get
            Return GetParentObj(Of WeighingDevice)("WeighingDevice")
        End Get
    End Property

    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StationaryWeighingManager() As StationaryWeighingManager
        Get
            Return Me.Manager
        End Get
    End Property

    Public Overloads Function ItemByPk(key As Guid) As PreDefPartsWD
        ' Linear search by key; returns Nothing when no item matches.
        Return (From itm As PreDefPartsWD In Me Where Object.Equals(itm.Key, key)).FirstOrDefault
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As PreDefPartsWD)
        ' When the collection belongs to a device, the item's WeighingDeviceKey is overwritten
        ' with that device's key before the base insert.
        If item IsNot Nothing AndAlso WeighingDevice IsNot Nothing Then
            item.WeighingDeviceKey = WeighingDevice.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

    Public Sub New(parent As StationaryWeighingManager, list As IEnumerable(Of PreDefPartsWD))
        MyBase.New(parent, list, "")
    End Sub

    Public Function GetNextSortNbr(weighingDeviceKey As Guid) As Integer
        ' Counts the device's items and adds one, so three items give 4; gaps or duplicates in
        ' SortNbr are not considered.
        Return (From itm As PreDefPartsWD In Me Where itm.WeighingDeviceKey = weighingDeviceKey).Count + 1
    End Function

    Public Function FindAllInGroup(groupName As String) As List(Of PreDefPartsWD)
        ' Exact, case-sensitive name match across all devices in the collection.
        Return (From itm In Me
                Where String.Equals(itm.PartGrpName, groupName)).ToList
    End Function

    ''' <summary>
    ''' Moves one item from oldSortNbr to newSortNbr. Its neighbours are shifted first within its
    ''' group, then the rest of the device, and finally every number on the device is rebuilt by
    ''' NewCountForSortNbr.
    ''' </summary>
    Friend Sub RefreshSortNbrs(preDefPartsWD As PreDefPartsWD, newSortNbr As Integer, oldSortNbr As Integer)
        If preDefPartsWD Is Nothing Then Throw New ArgumentNullException("preDefPartsWD")
        ' A nested call made while numbers are being shifted returns here without changes.
        If _sortingInProgress Then Return
        _sortingInProgress = True
        Dim mainList = (From itm In Me
                        Where String.Equals(itm.PartGrpName, preDefPartsWD.PartGrpName) AndAlso itm.WeighingDeviceKey = preDefPartsWD.WeighingDeviceKey _
                        Order By itm.SortNbr).ToList
        ' For a grouped item, the neighbours inside its group are shifted first.
        If Not String.IsNullOrWhiteSpace(preDefPartsWD.PartGrpName) Then 'first we sort only the group
            Dim groupList = (From grp In mainList Where String.Equals(grp.PartGrpName, preDefPartsWD.PartGrpName) Order By grp.SortNbr).ToList
            SetSortNbr(preDefPartsWD, groupList, newSortNbr, oldSortNbr)
        End If
        'after that we can sort the main list of the device
        mainList = (From itm In Me Where itm.WeighingDeviceKey = preDefPartsWD.WeighingDeviceKey AndAlso
                                         (String.IsNullOrWhiteSpace(preDefPartsWD.PartGrpName) OrElse Not String.Equals(itm.PartGrpName, preDefPartsWD.PartGrpName))
                    Order By itm.SortNbr).ToList
        ' This pass covers the whole device when the item has no group, and otherwise only the
        ' items outside its group, so no item is shifted twice.
        SetSortNbr(preDefPartsWD, mainList, newSortNbr, oldSortNbr)
        ' The flag must be cleared first, or NewCountForSortNbr would return at once and skip the
        ' renumbering.
        _sortingInProgress = False

        'order is important
        NewCountForSortNbr(preDefPartsWD)
    End Sub

    Private Sub SetSortNbr(preDefPartsWD As PreDefPartsWD, partList As List(Of PreDefPartsWD), newSortNbr As Integer, oldSortNbr As Integer)
        ' Moving from 2 to 4, items 3 and 4 become 2 and 3, freeing 4. Moving from 4 to 2, items 2
        ' and 3 become 3 and 4, freeing 2. Equal numbers select an empty range, and the moved item
        ' is excluded by key.
        If newSortNbr > oldSortNbr Then
            For Each part In (From itm In partList Where itm.SortNbr > oldSortNbr And itm.SortNbr <= newSortNbr And itm.Key <> preDefPartsWD.Key)
                part.SortNbr -= 1
            Next
        Else
            For Each part In (From itm In partList Where itm.SortNbr < oldSortNbr And itm.SortNbr >= newSortNbr And itm.Key <> preDefPartsWD.Key)
                part.SortNbr += 1
            Next
        End If
    End Sub

    Public Sub NewCountForSortNbr(preDefPartsWD As PreDefPartsWD)
        If preDefPartsWD Is Nothing Then Exit Sub
        If _sortingInProgress Then Exit Sub
        _sortingInProgress = True
        ' This snapshot is sorted before any change, so the loop walks the old order while the
        ' numbers are rewritten.
        Dim mainList = (From itm In Me Where itm.WeighingDeviceKey = preDefPartsWD.WeighingDeviceKey Order By itm.SortNbr).ToList
        Dim cnt As Integer = 0
        GroupSortNbr.Clear()

        ' Example: A=1 with no group, B=2 in G, C=3 with no group and D=4 in G give A=1, B=2, D=3,
        ' C=4. The group takes the place of its lowest member, and its later members are skipped.
        For Each itm As PreDefPartsWD In mainList
            If String.IsNullOrWhiteSpace(itm.PartGrpName) Then
                cnt += 1
                itm.SortNbr = cnt
            Else
                If Not GroupSortNbr.ContainsKey(itm.PartGrpName) Then
                    Dim groupList = (From grp In mainList Where grp.PartGrpName = itm.PartGrpName Order By grp.SortNbr).ToList
                    cnt += 1
                    ' cnt becomes the last number given to the group, so the next ungrouped item
                    ' follows it.
                    cnt = SetGroupSortNbr(groupList, cnt)
                    GroupSortNbr.Add(itm.PartGrpName, 1)
                End If
            End If
        Next
        _sortingInProgress = False
    End Sub

    ''' <summary>
    ''' Numbers the list consecutively from startNbr and returns the last number used; an empty list
    ''' returns startNbr - 1.
    ''' </summary>
    Private Function SetGroupSortNbr(groupList As List(Of PreDefPartsWD), startNbr As Integer) As Integer
        Dim nbr As Integer = startNbr
        For Each itm In groupList
            itm.SortNbr = nbr
            nbr += 1
        Next
        Return nbr - 1
    End Function

End Class
