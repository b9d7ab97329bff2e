''' <summary>
''' Keeps the SortNbr values of system parameters that share a ModuleNbr in order after one
''' parameter moves from an old to a new sort number. RefreshSortNbrs first shifts the neighbours
''' inside the moved parameter's group, then across the whole module, and then calls
''' NewCountForSortNbr to renumber the module from 1 with each group kept together.
''' _sortingInProgress is shared by both entry points, so a call made while either is running does
''' nothing. GroupSortNbr records which groups one renumbering pass has already handled.
''' </summary>
Module SystemParameterExtension
	Private _sortingInProgress As Boolean
	Private GroupSortNbr As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)


	''' <summary>
	''' Handles the Sort number changes of the params
	''' </summary>
	<System.Runtime.CompilerServices.Extension()>
	Friend Sub RefreshSortNbrs(sysParam As SystemParameter, newSortNbr As Integer, oldSortNbr As Integer)
		If sysParam Is Nothing Then
			Throw New ArgumentNullException("sysParam")
		End If
		' A repeat call made while sorting is still running returns at once and does not shift
		' anything.
		If Not _sortingInProgress Then
			_sortingInProgress = True


			Dim itemsToSort = sysParam.Manager.SystemParameters.Where(Function(itm) itm.ModuleNbr = sysParam.ModuleNbr).OrderBy(Function(itm) itm.SortNbr).ToList()

			If sysParam.GroupingNbr <> 0 Then
				Dim itemList = itemsToSort.Where(Function(grp) grp.GroupingNbr = sysParam.GroupingNbr).OrderBy(Function(grp) grp.SortNbr).ToList()
				SetSortNbr(sysParam, itemList, newSortNbr, oldSortNbr)
			End If

			' The list is queried again because the group pass may have changed SortNbr values and
			' so the order.
			itemsToSort = sysParam.Manager.SystemParameters.Where(Function(itm) itm.ModuleNbr = sysParam.ModuleNbr).OrderBy(Function(itm) itm.SortNbr).ToList()
			SetSortNbr(sysParam, itemsToSort, newSortNbr, oldSortNbr)
			' The flag is cleared first because NewCountForSortNbr does nothing while it is set.
			_sortingInProgress = False
			NewCountForSortNbr(sysParam, sysParam.ModuleNbr)
		End If
	End Sub

	''' <summary>
	''' Sets the SortNbr properties of the given sysParam list.
	''' </summary>
	''' <param name="sysParam">SysParam usedef for finder</param>
	''' <param name="paramList">List to set</param>
	''' <param name="newSortNbr">New sortNbr</param>
	''' <param name="oldSortNbr">Old sortNbr</param>
	Private Sub SetSortNbr(sysParam As SystemParameter, paramList As List(Of SystemParameter), newSortNbr As Integer, oldSortNbr As Integer)
		' Example: moving from 2 to 5 lowers items 3 to 5 by one, which frees 5. When both numbers
		' are equal, neither range matches anything.
		If newSortNbr > oldSortNbr Then
			Dim objList = paramList.Where(Function(itm) itm.SortNbr > oldSortNbr And itm.SortNbr <= newSortNbr And itm.Key <> sysParam.Key)
			For Each item In objList
				item.SortNbr = item.SortNbr - 1
			Next
		Else
			Dim objList = paramList.Where(Function(itm) itm.SortNbr < oldSortNbr And itm.SortNbr >= newSortNbr And itm.Key <> sysParam.Key)
			For Each item In objList
				item.SortNbr = item.SortNbr + 1
			Next
		End If
	End Sub

	<System.Runtime.CompilerServices.Extension()>
	Public Sub NewCountForSortNbr(sysParam As SystemParameter, moduleNbr As Integer)
		If sysParam IsNot Nothing AndAlso Not _sortingInProgress Then
			_sortingInProgress = True


			Dim itemsToSort = sysParam.Manager.SystemParameters.Where(Function(itm) itm.ModuleNbr = moduleNbr).OrderBy(Function(itm) itm.SortNbr).ToList()
			Dim count = 0
			GroupSortNbr.Clear()
			For Each sysParameter In itemsToSort
				If sysParameter.GroupingNbr <> 0 Then
					If Not GroupSortNbr.ContainsKey(sysParameter.GroupingNbr) Then
						' A group is numbered as one block at the position of its lowest member.
						' For example, with A, B(g7), C(g7), D, E(g7), the result is A=1, B=2,
						' C=3, E=4, D=5.
						Dim itemList = itemsToSort.Where(Function(grp) grp.GroupingNbr = sysParameter.GroupingNbr).OrderBy(Function(grp) grp.SortNbr).ToList()
						count = count + 1
						count = SetGroupSortNbr(itemList, count)
						GroupSortNbr.Add(sysParameter.GroupingNbr, 1)
					End If
				Else
					count = count + 1
					sysParameter.SortNbr = count

				End If
			Next
			_sortingInProgress = False
		End If
	End Sub

	''' <summary>
	''' Returns the last number it assigned, so the caller continues after it. An empty list returns
	''' startNbr-1.
	''' </summary>
	Private Function SetGroupSortNbr(groupList As List(Of SystemParameter), startNbr As Integer) As Integer
		Dim result = startNbr
		For Each item In groupList
			item.SortNbr = result
			result = result + 1
		Next
		Return result - 1
	End Function

End Module
