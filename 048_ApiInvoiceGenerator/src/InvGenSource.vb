' Gathers invoice records for one run, either from cleaning entries filtered by tour and address,
' or from weighed waste entries plus object items filtered by area, waste code and address. The
' filtered records are sorted by invoice address, collective code, location, object type, object
' ID and date before being added to the list itself. Save passes on to the underlying collections'
' own Save, so changes made through the records' pass-through properties can be stored.
Imports Api.Parts
Imports Api.ContainersCleaning
Imports Api.Address
Imports Api.Balance

Friend Class InvGenSource
  Inherits List(Of InvGenRecord)

  Private ReadOnly srcType As SourceType
  Private ReadOnly srcCleaneds As Cleaneds
  Private ReadOnly srcWasteDatas As WasteDatas
  Private ReadOnly srcObjectItems As ObjectItems

#Region "Sub New"

  ''' <summary>
  ''' Guid.Empty for tourKey or adrKey disables that filter.
  ''' </summary>
  Public Sub New(ByVal source As Cleaneds, ByVal tourKey As Guid, ByVal adrKey As Guid)
    if source is nothing  then
      Throw new ArgumentNullException("source")
    End If

    srcType = SourceType.Cleaneds

    srcCleaneds = source
    Init(srcCleaneds, tourKey, adrKey)
  End Sub

  ''' <summary>
  ''' Only the waste collection is checked for null; source2 may be Nothing, in which case only
  ''' waste records are gathered.
  ''' </summary>
  Public Sub New(ByVal source As WasteDatas, ByVal source2 As ObjectItems, ByVal areaCode As String, ByVal wasteCode As String, ByVal adrKey As Guid)
    if source is nothing  then
      Throw new ArgumentNullException("source")
    End If

    srcType = SourceType.WasteDatas

    srcWasteDatas = source
    srcObjectItems = source2
    Init(srcWasteDatas, source2, areaCode, wasteCode, adrKey)
  End Sub

#End Region

#Region "Init Code"

  Private Sub Init(ByVal source As Cleaneds, ByVal tourKey As Guid, ByVal adrKey As Guid)
    if source.Count = 0  then
      Exit Sub
    End If

    Dim list As New List(Of InvGenRecord)
    For Each cleanedItem As Cleaned In source
      If tourKey = Guid.Empty OrElse cleanedItem.TourKey = tourKey Then
        If adrKey = Guid.Empty OrElse cleanedItem.AdrKey = adrKey Then
          list.Add(New InvGenRecord(cleanedItem))
        End If
      End If
    Next

    SortAndAddRange(list)
  End Sub

  Private Sub Init(ByVal source As WasteDatas, ByVal source2 As ObjectItems, ByVal areaCode As String, ByVal wasteCode As String, ByVal adrKey As Guid)
	Dim list As New List(Of InvGenRecord)

    If source IsNot Nothing AndAlso source.Count > 0 Then
      For Each wasteRec As WasteData In source
        ' A blank filter value matches every entry; otherwise the comparison ignores case.
        If string.IsNullOrWhiteSpace(areaCode) OrElse String.Equals(wasteRec.AreaCode, areaCode, StringComparison.CurrentCultureIgnoreCase) Then
          If string.IsNullOrWhiteSpace(wasteCode) OrElse String.Equals(wasteRec.WasteTypeKey, wasteCode, StringComparison.CurrentCultureIgnoreCase) Then
            ' Comparing a Guid with Nothing tests for Guid.Empty, so an empty key disables the
            ' address filter here as well.
            If adrKey = Nothing OrElse wasteRec.GetAdrKey = adrKey Then
              list.Add(New InvGenRecord(wasteRec))
            End If
          End If
        End If
      Next
    End If

    If source2 IsNot Nothing AndAlso source2.Count > 0 Then
      For Each objItem As ObjectItem In source2
        If string.IsNullOrWhiteSpace(areaCode) OrElse String.Equals(objItem.AreaCode, areaCode, StringComparison.CurrentCultureIgnoreCase) Then
          If string.IsNullOrWhiteSpace(wasteCode) OrElse String.Equals(objItem.WasteTypeCode, wasteCode, StringComparison.CurrentCultureIgnoreCase) Then
            If adrKey = Nothing OrElse objItem.GetAdrKey = adrKey Then
              ' An object item is skipped when a record already in the list has the same
              ' ObjectIDMan, whether it came from a waste entry or an earlier object item.
              If Not ExistsObjItem(list, objItem) Then
                list.Add(New InvGenRecord(objItem))
              End If
            End If
          End If
        End If
      Next
    End If

    SortAndAddRange(list)
  End Sub

  Private Sub SortAndAddRange(ByVal tmpList As List(Of InvGenRecord))
    If tmpList Is Nothing OrElse tmpList.Count = 0 Then
      Exit Sub
    End If

    ' LINQ Order By is stable, so entries equal on all six keys keep their collection order.
    Dim list As List(Of InvGenRecord) = (From itm In tmpList Order By itm.InvoiceAdrString, itm.InvoicePerCode, itm.LocationString, itm.ObjectTypeString, itm.ObjectItemString, itm.DetailDate).ToList
    AddRange(list)
  End Sub

  Private Shared Function ExistsObjItem(ByVal list As List(Of InvGenRecord), ByVal objItem As ObjectItem) As Boolean
    If list Is Nothing Then
      Return False
    End If

    If objItem Is Nothing Then
      Return False
    End If

    ' Two null IDs count as equal under String.Equals, so they are also treated as duplicates.
    Return (From itm In list Where itm.ObjectItem IsNot Nothing AndAlso String.Equals(itm.ObjectItem.ObjectIDMan, objItem.ObjectIDMan, StringComparison.CurrentCultureIgnoreCase)).Count > 0
  End Function

  Public Function Save() As Boolean
    Select Case srcType
      Case SourceType.Cleaneds
        Return srcCleaneds.Save(False)
      Case SourceType.WasteDatas
        ' Waste entries are saved first; if that fails, the object items are not saved and False
        ' is returned.
        Dim ret As Boolean = srcWasteDatas.Save(False)
        If ret = False Then
          Return False
        End If
        If srcObjectItems IsNot Nothing Then
          ret = srcObjectItems.Save(False)
        End If
        Return ret
      Case Else
        Return False
    End Select
  End Function

#End Region
End Class
