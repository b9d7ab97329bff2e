' Adds behaviour to the row type: reactions to property changes, validation, and a mirror
' mechanism. A mirror is a row whose MirrorKey points to a source row on another tour address.
' CreateMirror adds such a copy under a target ToursAdr and saves it. From then on, every property
' change on a row runs UpdateItemsWithMirror, which copies values from a mirror into its source
' and into the source's other mirrors, or from a source into its mirrors. Identity, location and
' per-row flags are never copied. Validating gathers column errors for the container type, for a
' ScanId used with an Amount other than 1, and for ScanIds already recorded elsewhere.
Imports System.Data
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Gallanix.Dal
Imports Api.Parts
Imports Ixtelix.Data
Imports Ixtelix.Core
Imports System.Text

<DisplayName("Adresse/Tour/Conatiner"), Description("Tabelle: tblContToAdrTour. Container assignement to a tour definition by a customer"),
EntityClassMetadata(TableName:="tblContToAdrTour", DataTableName:="ContToAdrTour", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ContTypeKey"),
Ixtelix.Data.GridEditableAttribute(True)>
Partial Public Class ContToAdrTour
    Inherits DataRowObject(Of ContainersCleaningManager)

#Region "Updates"

    ''' <summary>
    ''' Shared across all instances. While one propagation runs, no other row starts one until the
    ''' Finally block clears the flag.
    ''' </summary>
    Private Shared updateMirrorInProgress As Boolean

#End Region

#Region "Lookup Fields"

    Private _objectItem As ObjectItem
    Public ReadOnly Property ObjectItem As ObjectItem
        Get
            ' TryCast yields Nothing when ContType is not an ObjectItem, and in that case the cast
            ' is tried again on the next read. OnPropertyChanged clears the cache when ContType
            ' changes.
            If _objectItem Is Nothing Then _objectItem = TryCast(ContType, ObjectItem)
            Return _objectItem
        End Get
    End Property

#End Region

#Region "Row Changed events"

    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        MyBase.OnPropertyChanged(propertyName)
        ' Runs for every property name, before the per-name handling below, so each change also
        ' reaches the linked mirror rows.
        UpdateItemsWithMirror(Me)
        Select Case propertyName
            Case NameOf(ContType)
                _objectItem = Nothing
                MyBase.OnPropertyChanged(NameOf(ObjectItem))
                If ContType IsNot Nothing Then
                    If Amount = 0 Then
                        Amount = 1
                    End If
                End If
            Case NameOf(MirrorKey)
                MyBase.OnPropertyChanged(NameOf(IsMirror))
                MyBase.OnPropertyChanged(NameOf(IsMirrorOrHasMirrors))
            Case NameOf(CleanOnDemand)
                ' This and the next case keep CleanNextTime False whenever CleanOnDemand is False,
                ' whichever of the two flags changed.
                If CleanOnDemand = False Then
                    CleanNextTime = False
                End If
            Case NameOf(CleanNextTime)
                If CleanOnDemand = False Then
                    CleanNextTime = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Joins the container type and the ScanId with " - ". If either part is missing, only the
    ''' other one appears; if both are missing, the result is an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim result As New StringBuilder
        If ObjectItem IsNot Nothing Then result.Append(ObjectItem.ToString)
        If Not String.IsNullOrWhiteSpace(ScanId) Then
            If result.Length > 0 Then result.Append(" - ")
            result.Append(ScanId)
        End If
        Return result.ToString
    End Function

#End Region

#Region "Validating"

    ''' <summary>
    ''' Checks every rule rather than stopping at the first failure, so all column errors are set in
    ''' a single pass.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Dim result As Boolean = True
        Dim err As String
        If ContTypeKey = Guid.Empty Then SetColumnError(ContainersCleaningStrings.ErrorMustSelectContainer, NameOf(ContTypeKey)) : result = False
        If Amount <> 1 Then
            If Not String.IsNullOrWhiteSpace(ScanId) Then SetColumnError(ContainersCleaningStrings.RegisteringScanIdAllowedOnlyIfAmountEqualsOne, NameOf(ScanId)) : result = False
        End If
        err = ValidateScanIdInTourAdr(Me)
        If Not String.IsNullOrWhiteSpace(err) Then SetColumnError(err, NameOf(ScanId)) : result = False
        ' A mirror is checked through its source row, so mirrors sharing the source's ScanId do
        ' not count as conflicting with it.
        err = If(IsMirror, ValidateScanId(Mirror), ValidateScanId(Me))
        If Not String.IsNullOrWhiteSpace(err) Then SetColumnError(err, NameOf(ScanId)) : result = False
        Return result
    End Function

    Private Function ValidateScanIdInTourAdr(item As ContToAdrTour) As String
        If item Is Nothing Then Throw New ArgumentException(NameOf(item))
        If String.IsNullOrWhiteSpace(item.ScanId) Then Return ""
        ' Passes the row's own Key together with the ScanId and TourAdrKey to ExistsInTourAdr.
        If Manager.ContToAdrToursNld(True).ExistsInTourAdr(item.ScanId, item.TourAdrKey, item.Key) Then
            Return String.Format(ContainersCleaningStrings.TwoOrMoreContainersWithSameScanIDInTourAddress, item.ScanId, item.TourAdr.TourInfo, item.TourAdr.Adr)
        Else
            Return ""
        End If

    End Function

    ''' <summary>
    ''' Produces one line per conflicting row, or an empty string when there is no conflict. A row
    ''' whose tour address or address is missing is reported with the location Unbekannt. A row on a
    ''' different tour address is reported unless both tour addresses share the same address and
    ''' both are CleaningOnly.
    ''' </summary>
    Private Shared Function ValidateScanId(item As ContToAdrTour) As String
        If item Is Nothing Then Throw New ArgumentException(NameOf(item))
        Dim toursAdrDeputyConts As ContToAdrTours
        If String.IsNullOrWhiteSpace(item.ScanId) Then
            Return ""
        ElseIf item.Manager.ContToAdrToursNld(True).Exists(item.ScanId, item.Key) Then
            'Find all conts with ScanId
            toursAdrDeputyConts = item.Manager.ContToAdrToursNld(True).FindByScanId(item.ScanId, item.Key)
            Dim result As New StringBuilder
            For Each toursAdrDeputyCont In toursAdrDeputyConts
                If toursAdrDeputyCont.TourAdr Is Nothing OrElse toursAdrDeputyCont.TourAdr.Adr Is Nothing Then
                    If result.Length > 0 Then result.AppendLine()
                    result.Append(String.Format(ContainersCleaningStrings.ErrorScanIdAlreadyRecordedAtLocation, item.ScanId, "Unbekannt", toursAdrDeputyCont.DeputyDate.GetValueOrDefault.ToString("d")))
                ElseIf item.TourAdrKey <> toursAdrDeputyCont.TourAdrKey AndAlso
                        (item.TourAdr.AdrKey <> toursAdrDeputyCont.TourAdr.AdrKey OrElse Not item.TourAdr.CleaningOnly OrElse Not toursAdrDeputyCont.TourAdr.CleaningOnly) Then
                    If result.Length > 0 Then result.AppendLine()
                    result.Append(String.Format(ContainersCleaningStrings.ErrorScanIdAlreadyRecordedAtLocation, item.ScanId, toursAdrDeputyCont.TourAdr.Adr, toursAdrDeputyCont.DeputyDate.GetValueOrDefault.ToString("d")))
                End If
            Next
            Return result.ToString
        Else
            Return ""
        End If
    End Function

#End Region

#Region "Saving"

    ''' <summary>
    ''' Nothing to delete or save beyond the row itself; both overrides report success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

#Region "Mirrors"

    Public ReadOnly Property MirrorInfo As String
        Get
            ' An empty string when there is no source row; otherwise the source's TourInfo, or an
            ' empty string if the source has no tour address.
            If Mirror Is Nothing Then Return ""
            Dim result As New System.Text.StringBuilder
            If Mirror.TourAdr IsNot Nothing Then result.Append(Mirror.TourAdr.TourInfo)
            Return result.ToString
        End Get
    End Property

    Public ReadOnly Property IsMirror As Boolean
        Get
            If IsDeleted Then Return False
            ' A Nothing key becomes Guid.Empty, so the property is True only for a real key on a
            ' row that is not deleted.
            Return MirrorKey.GetValueOrDefault <> Guid.Empty
        End Get
    End Property

    Public ReadOnly Property IsMirrorOrHasMirrors As Boolean
        Get
            Return IsMirror OrElse HasMirrors
        End Get
    End Property

    Public ReadOnly Property HasMirrors As Boolean
        Get
            ' A mirror never reports mirrors of its own. A source has mirrors when its
            ' ContToAdrTours collection holds any rows.
            If IsMirror Then Return False
            Return HasItemMirror()
        End Get
    End Property

    Private Function HasItemMirror() As Boolean
        Return (ContToAdrTours.Count > 0)
    End Function

    ''' <summary>
    ''' Raises the notifications on the source row, because the source's HasMirrors depends on its
    ''' mirrors.
    ''' </summary>
    Friend Sub UpdateHasMirrors()
        If Mirror IsNot Nothing Then
            Mirror.OnPropertyChanged(NameOf(HasMirrors))
            Mirror.OnPropertyChanged(NameOf(IsMirrorOrHasMirrors))
        End If
    End Sub

    Friend Function CreateMirror(target As ToursAdr) As ContToAdrTour
        If target Is Nothing Then Return Nothing
        Dim result As ContToAdrTour = target.ContToAdrTours.AddNew
        result.TourAdrKey = target.Key
        result.MirrorKey = Key
        ' Copies all values except identity, tour address, mirror link, TempLocated and IsDeleted,
        ' which is the same exclusion list the sync uses.
        Me.CopyPropertyValues(result, NameOf(Key), NameOf(TourAdrKey), NameOf(MirrorKey), NameOf(TempLocated), NameOf(IsDeleted))
        result.EndEdit()
        target.Save(False)
        ' HasMirrors is computed from this row's collection, so its listeners are notified
        ' here, once the collection holds the new mirror.
        ContToAdrTours.Requery(False)
        MyBase.OnPropertyChanged(NameOf(HasMirrors))
        MyBase.OnPropertyChanged(NameOf(IsMirrorOrHasMirrors))
        Return result
    End Function

    Private Shared Sub UpdateItemsWithMirror(item As ContToAdrTour)
        If updateMirrorInProgress Then Exit Sub
        updateMirrorInProgress = True
        Try
            ' Exit Sub inside the Try still runs the Finally block, so the shared flag is always
            ' cleared. Rows that have no Key yet are skipped.
            If item.Key = Guid.Empty Then Exit Sub
            If item.ContToAdrTours Is Nothing Then Exit Sub
            Dim itemsToUpdate As ContToAdrTours
            If item.IsMirror Then
                ' The mirror first pushes its values into the source. The shared flag keeps that
                ' copy from starting a second propagation.
                item.CopyPropertyValues(item.Mirror, NameOf(Key), NameOf(TourAdrKey), NameOf(MirrorKey), NameOf(TempLocated), NameOf(IsDeleted))
                itemsToUpdate = item.Mirror.ContToAdrTours
            Else
                itemsToUpdate = item.ContToAdrTours
            End If
            For Each contToAdrTourToUpdate In itemsToUpdate
                If contToAdrTourToUpdate Is Nothing Then Continue For
                ' Skips the row that triggered the update, so it is not overwritten with its own
                ' values.
                If contToAdrTourToUpdate.Key = item.Key Then Continue For
                ' Change events are switched off on each target during the copy and back on
                ' afterwards.
                contToAdrTourToUpdate.RaiseChangeEvents = False
                item.CopyPropertyValues(contToAdrTourToUpdate, NameOf(Key), NameOf(TourAdrKey), NameOf(MirrorKey), NameOf(TempLocated), NameOf(IsDeleted))
                contToAdrTourToUpdate.RaiseChangeEvents = True
            Next
        Finally
            updateMirrorInProgress = False
        End Try
    End Sub

#End Region

End Class
