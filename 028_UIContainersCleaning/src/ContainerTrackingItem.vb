' Wraps one container position of a tour for editing in the cleaning screen, combining the planned
' assignment with its recorded cleaning entry. An item is built either as editable from a planned
' assignment or as read-only from an existing cleaning record, and the read-only path calls
' SetCleaned at once. SetCleaned copies the record's key, date, count, scan ID and price into the
' tracked properties while notifications are muted. It then raises one batch of notifications
' through UpdateCleanedFields. Cancel and Validating also act on the attached record, not only on
' the item.
Imports System.Runtime.CompilerServices
Imports System.Text
Imports Api.ContainersCleaning
Imports Api.Parts
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Windows.Tools

Public Class ContainerTrackingItem
    Inherits EditableObject

    ''' <summary>
    ''' Builds an editable item from a planned assignment. ParentAdrKey and AdrKey both come from
    ''' its tour address, so they start equal, and both stay Guid.Empty when the assignment has no
    ''' tour address.
    ''' </summary>
    Public Sub New(tour As Tour, contToAdrTour As ContToAdrTour)

        If tour Is Nothing Then
            Throw New ArgumentNullException(NameOf(tour))
        End If
        If contToAdrTour Is Nothing Then
            Throw New ArgumentNullException(NameOf(contToAdrTour))
        End If
        _IsReadOnly = False


        _Tour = tour
        If contToAdrTour.TourAdr IsNot Nothing Then
            Me.ParentAdrKey = contToAdrTour.TourAdr.AdrKey
            Me.AdrKey = contToAdrTour.TourAdr.AdrKey
            Me.AdrInvKey = contToAdrTour.TourAdr.AdrInvKey
        End If
        Me.OrigContToAdrTourKey = contToAdrTour.Key
        ' The assignment object is kept so that CleanedCleanedOnly can fall back to its tour
        ' address while no cleaning record is attached.
        _origContToAdrTour = contToAdrTour
        ' The price starts from the plan, and SetCleaned replaces it with the recorded price once
        ' a record is attached.
        Me.Price1 = contToAdrTour.Price1

        Me.ObjectItem = contToAdrTour.ObjectItem
        If contToAdrTour.ObjectItem IsNot Nothing Then
            Me.ObjectTypeKey = contToAdrTour.ObjectItem.ObjectTypeKey
        End If

    End Sub

    ''' <summary>
    ''' Builds a read-only item for an existing cleaning record. The parent address is passed
    ''' separately and must not be empty, while AdrKey and AdrInvKey come from the record itself.
    ''' </summary>
    Public Sub New(tour As Tour, parentAdrKey As Guid, cleaned As Cleaned)
        If tour Is Nothing Then
            Throw New ArgumentNullException(NameOf(tour))
        End If
        If cleaned Is Nothing Then
            Throw New ArgumentNullException(NameOf(cleaned))
        End If
        If parentAdrKey = Guid.Empty Then
            Throw New ArgumentException("Keine GUID angegeben", NameOf(parentAdrKey))
        End If

        _IsReadOnly = True
        _Tour = tour
        Me.ParentAdrKey = parentAdrKey
        Me.AdrKey = cleaned.AdrKey
        Me.AdrInvKey = cleaned.AdrInvKey
        ' The assignment key and object are copied only when the record references an assignment.
        ' Otherwise OrigContToAdrTourKey stays Guid.Empty and OrigContToAdrTour stays Nothing.
        If cleaned.ContToAdrTour IsNot Nothing Then
            Me.OrigContToAdrTourKey = cleaned.ContToAdrTourKey.GetValueOrDefault
            _origContToAdrTour = cleaned.ContToAdrTour
        End If

        Me.Price1 = cleaned.Price1
        Me.ObjectItem = cleaned.ObjectItem
        If cleaned.ObjectItem IsNot Nothing Then
            Me.ObjectTypeKey = cleaned.ObjectItem.ObjectTypeKey
        End If

        ' This must run after ObjectItem is set, because SetCleaned compares the record's
        ' container with it to fill DiffObjectItem.
        Me.SetCleaned(cleaned)

    End Sub


    ''' <summary>
    ''' True only inside SetCleaned. While it is set, the OnPropertyChanged override drops
    ''' notifications, so the many assignments there raise nothing one by one.
    ''' </summary>
    Private _NoRaiseCHangedEvents As Boolean = False


    Private ReadOnly _IsReadOnly As Boolean
    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return _IsReadOnly
        End Get
    End Property

    Private ReadOnly _Tour As Tour
    Public ReadOnly Property Tour() As Tour
        Get
            Return _Tour
        End Get
    End Property

    Public Property ParentAdrKey As Guid
        Get
            Return GetData(Of Guid)("ParentAdrKey")
        End Get
        Set(value As Guid)
            SetData(Of Guid)("ParentAdrKey", value)
        End Set
    End Property
    Public Property AdrKey As Guid
        Get
            Return GetData(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            SetData(Of Guid)("AdrKey", value)
        End Set
    End Property
    Public Property AdrInvKey As Guid?
        Get
            Return GetData(Of Guid?)("AdrInvKey")
        End Get
        Set(value As Guid?)
            SetData(Of Guid?)("AdrInvKey", value)
        End Set
    End Property

    Public Property ObjectItem() As ObjectItem
        Get
            Return GetData(Of ObjectItem)("ObjectItem")
        End Get
        Set(value As ObjectItem)
            SetData(Of ObjectItem)("ObjectItem", value)
        End Set
    End Property
    ''' <summary>
    ''' Shows the planned container's ID, followed by the recorded one when they differ. For
    ''' example, C-12 planned and C-40 recorded give C-12 / C-40. With no planned container the
    ''' result is an empty string.
    ''' </summary>
    Public ReadOnly Property ObjectItemInfo() As String
        Get
            If ObjectItem Is Nothing Then
                Return ""
            End If

            If DiffObjectItem Is Nothing Then
                Return ObjectItem.ObjectIDMan
            End If
            Return ObjectItem.ObjectIDMan & " / " & Me.DiffObjectItemInfo

        End Get
    End Property
    Public Property DiffObjectItem() As ObjectItem
        Get
            Return GetData(Of ObjectItem)("DiffObjectItem")
        End Get
        Set(value As ObjectItem)
            SetData(Of ObjectItem)("DiffObjectItem", value)
        End Set
    End Property
    Public ReadOnly Property DiffObjectItemInfo() As String
        Get
            If DiffObjectItem Is Nothing Then
                Return ""
            End If
            Return DiffObjectItem.ObjectIDMan
        End Get
    End Property
    Public Property ObjectTypeKey As Guid
        Get
            Return GetData(Of Guid)("ObjectTypeKey")
        End Get
        Set(value As Guid)
            SetData(Of Guid)("ObjectTypeKey", value)
        End Set
    End Property

    Public Property OrigContToAdrTourKey As Guid
        Get
            Return GetData(Of Guid)("OrigContToAdrTourKey")
        End Get
        Set(value As Guid)
            SetData("OrigContToAdrTourKey", value)
        End Set
    End Property

    Private ReadOnly _origContToAdrTour As ContToAdrTour

    Public ReadOnly Property OrigContToAdrTour() As ContToAdrTour
        Get
            Return _origContToAdrTour
        End Get
    End Property

    Public Property Price1 As Decimal
        Get
            Return GetData(Of Decimal)("Price1")
        End Get
        Set(value As Decimal)
            Me.SetData(Of Decimal)("Price1", value)
        End Set
    End Property

    ''' <summary>
    ''' Depends only on the attached record, so it changes only through SetCleaned, which is why
    ''' UpdateCleanedFields raises it explicitly.
    ''' </summary>
    Public ReadOnly Property HasEntry() As Boolean
        Get
            Return Me.Cleaned IsNot Nothing
        End Get
    End Property

    Public Property CleanedKey() As Guid?
        Get
            Return GetData(Of Guid?)("CleanedKey")
        End Get
        Set(value As Guid?)
            SetData("CleanedKey", value)
        End Set
    End Property

    Private _cleaned As Cleaned

    Public ReadOnly Property Cleaned() As Cleaned
        Get
            Return _cleaned
        End Get
    End Property
    Public Property CleanedNbr() As Integer
        Get
            Return GetData(Of Integer)("CleanedNbr")
        End Get
        Set(value As Integer)
            Me.SetData("CleanedNbr", value)
        End Set
    End Property
    Public Property CleanedScanId() As String
        Get
            Return GetData("CleanedScanId", "")
        End Get
        Set(value As String)
            Me.SetData("CleanedScanId", value)
        End Set
    End Property

    Public Property CleanedDate() As Date
        Get
            Return GetData(Of Date)("CleanedDate")
        End Get
        Set(value As Date)
            Me.SetData(Of Date)("CleanedDate", value)
        End Set
    End Property
    ''' <summary>
    ''' Uses the record's flag when a record is attached and otherwise falls back to the planned
    ''' tour address. It returns False when there is no assignment or the assignment has no tour
    ''' address.
    ''' </summary>
    Public ReadOnly Property CleanedCleanedOnly() As Boolean
        Get
            If Cleaned Is Nothing Then
                If OrigContToAdrTour Is Nothing Then
                    Return False
                End If
                If OrigContToAdrTour.TourAdr Is Nothing Then
                    Return False
                End If
                Return OrigContToAdrTour.TourAdr.CleaningOnly
            End If
            Return Cleaned.CleanedOnly
        End Get
    End Property
    Public ReadOnly Property CleanedCleanDate() As Date
        Get
            ' Returning Nothing from a Date property yields the default Date, so an item without a
            ' record reports the minimum date rather than an empty value.
            If Cleaned Is Nothing Then
                Return Nothing
            End If
            Return Cleaned.CleanDate
        End Get
    End Property
    Public ReadOnly Property CleanedCreator() As String
        Get
            If Cleaned Is Nothing Then
                Return Nothing
            End If
            Return Cleaned.Creator
        End Get
    End Property
    Public ReadOnly Property CleanedDateEdited() As Date
        Get
            If Cleaned Is Nothing Then
                Return Nothing
            End If
            Return Cleaned.DateEdited
        End Get
    End Property
    Public ReadOnly Property CleanedUserEdited() As String
        Get
            If Cleaned Is Nothing Then
                Return Nothing
            End If
            Return Cleaned.UserEdited
        End Get
    End Property

    ''' <summary>
    ''' Attaches or detaches the cleaning record and mirrors its values into the tracked properties.
    ''' Passing Nothing resets them, with CleanedNbr becoming 0 and CleanedScanId becoming Nothing.
    ''' </summary>
    Friend Sub SetCleaned(cleaned As Cleaned)
        _NoRaiseCHangedEvents = True

        If cleaned Is Nothing Then
            _cleaned = Nothing
            Me.CleanedKey = Nothing
            Me.CleanedDate = Nothing
            Me.CleanedNbr = Nothing
            Me.CleanedScanId = Nothing
            Me.DiffObjectItem = Nothing
        Else
            _cleaned = cleaned
            Me.CleanedKey = _cleaned.Key
            Me.CleanedDate = _cleaned.CleanDate
            ' A missing count on the record becomes 0, which Validating then rejects when a scan
            ' ID is present.
            Me.CleanedNbr = _cleaned.NbrCleaned.GetValueOrDefault
            Me.CleanedScanId = _cleaned.CleanID
            Me.Price1 = _cleaned.Price1

            ' DiffObjectItem is set only when both containers are known and their keys differ. In
            ' every other case it is cleared, including when either container is missing.
            If ObjectItem IsNot Nothing AndAlso cleaned.ObjectItem IsNot Nothing _
                 AndAlso ObjectItem.Key <> cleaned.ObjectItem.Key Then
                Me.DiffObjectItem = cleaned.ObjectItem
            Else
                Me.DiffObjectItem = Nothing
            End If
        End If

        ' Notifications are switched back on before the batch is raised. UpdateCleanedFields calls
        ' the base method directly, so it would not be muted either way.
        _NoRaiseCHangedEvents = False
        Me.UpdateCleanedFields()

    End Sub

    ''' <summary>
    ''' Each change that SetCleaned does not mute first sets the busy state, then notifies. A change
    ''' of ObjectItem also notifies ObjectItemInfo, which is derived from it.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)

        If Not _NoRaiseCHangedEvents Then
            UIServices.SetBusyState()
            MyBase.OnPropertyChanged(propertyName)
            Select Case propertyName
                Case NameOf(ObjectItem)
                    MyBase.OnPropertyChanged(NameOf(ObjectItemInfo))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Raises notifications for HasEntry and the record-derived values so bound views refresh after
    ''' the record changes. It bypasses the override, so it neither checks the mute flag nor sets
    ''' the busy state.
    ''' </summary>
    Friend Sub UpdateCleanedFields()

        MyBase.OnPropertyChanged(NameOf(HasEntry))
        MyBase.OnPropertyChanged(NameOf(CleanedNbr))
        MyBase.OnPropertyChanged(NameOf(CleanedScanId))
        MyBase.OnPropertyChanged(NameOf(CleanedDateEdited))
        MyBase.OnPropertyChanged(NameOf(CleanedUserEdited))
        MyBase.OnPropertyChanged(NameOf(CleanedCleanDate))
        MyBase.OnPropertyChanged(NameOf(CleanedCreator))

    End Sub

    ''' <summary>
    ''' Joins the container info, the count and the record's own text with dashes. For example, C-12
    ''' with count 3 and no record gives C-12 - 3, and without container info the count comes first.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder
        If Not String.IsNullOrWhiteSpace(ObjectItemInfo) Then
            sb.Append(ObjectItemInfo)
        End If

        If sb.Length > 0 Then
            sb.Append(" - ")
        End If
        sb.Append(CleanedNbr)

        If Cleaned IsNot Nothing Then
            sb.Append(" - ")
            sb.Append(Cleaned.ToString)
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Rolls back the item's own edits first, then the pending changes of the attached record,
    ''' which is cast to DataRowObject for that.
    ''' </summary>
    Friend Sub Cancel()

        CancelEdit()
        If Me.Cleaned IsNot Nothing Then
            CType(Cleaned, DataRowObject).Cancel()
        End If
    End Sub
    ''' <summary>
    ''' Lets code in the same assembly run the protected validation; its Boolean result is discarded
    ''' here.
    ''' </summary>
    Friend Sub CallValidating()
        Me.Validating()
    End Sub

    ''' <summary>
    ''' Checks only items that carry a record and a non-blank scan ID. Errors the record holds for
    ''' CleanID are copied onto CleanedScanId. A count of 0 or less marks CleanedNbr and makes the
    ''' result False, so a count of 0 returns False while a count of 2 keeps True.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean

        Dim ret = True

        If Me.Cleaned IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(Me.CleanedScanId) Then

            For Each err As KeyValuePair(Of String, ErrorMsg) In CType(Me.Cleaned, DataErrorInfo).ErrorMsgs
                If err.Value.PropertyDescriptor.Name = NameOf(Api.ContainersCleaning.Cleaned.CleanID) Then
                    Me.SetColumnError(err.Value.Message, NameOf(Me.CleanedScanId))
                End If
            Next


            If Me.CleanedNbr <= 0 Then
                Me.SetColumnError("Anzahl darf nicht 0 oder kleiner sein.", NameOf(Me.CleanedNbr))
                ret = False
            End If
        End If

        Return ret

    End Function

End Class
