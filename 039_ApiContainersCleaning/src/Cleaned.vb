' Represents one row of tblCleaned, recording how many containers were cleaned, at which address,
' on which tour and date, with optional scan ID, prices and billing flags. Each data property
' reads and writes its column through GetRowValue and SetRowValue. Each foreign key has a
' companion property that looks up the related object on first read through the manager's
' application-level managers and caches it with SetRelObject. Validating rejects a scan ID already
' recorded on the same calendar date, checking the loaded collection first and then the database.
' OnBeforeSaving stores a concatenation of the key fields in HashCode before the base save logic
' runs.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix.Data.DataRowObject
Imports Ixtelix.Data.Usage
Imports Gallanix.Dal
Imports Api.Address
Imports Api.Parts

''' <summary>
''' Entity metadata ties the class to tblCleaned. It sets the ADO.NET ConflictOption to
''' OverwriteChanges and asks for filtering to be done on the server, which the DataRowObject base
''' and its manager interpret.
''' </summary>
<DisplayName("Containerreinigungen"), Description("Tabelle: tblCleaned. Table to store the actual cleaned containers back from tour")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblCleaned", DataTableName:="Cleaned", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Cleaned : Inherits DataRowObject(Of ContainersCleaningManager)
#Region "variables"
    ''' <summary>
    ''' Cache for ContType cast to ObjectItem, filled by the ObjectItem getter and cleared in
    ''' OnPropertyChanged whenever ContType changes.
    ''' </summary>
    Dim _objectItem As ObjectItem
    ''' <summary>
    ''' Side result of ExistDateAndScanID, which also returns the address key. Validating reads it
    ''' immediately after that call, so the two must stay together.
    ''' </summary>
    Dim existsScanId As Boolean
    ''' <summary>
    ''' Address key of the database record that last conflicted. Together with extAdr it lets
    ''' repeated validations of the same conflict skip the address lookup.
    ''' </summary>
    Dim lastAdrKey As Guid
    ''' <summary>
    ''' Address object found for lastAdrKey, used only to fill the duplicate-scan error message.
    ''' </summary>
    Dim extAdr As Api.Address.Address
#End Region

#Region "constructor"
    ''' <summary>
    ''' Does no initialisation; column values live in the row storage behind GetRowValue, and the
    ''' cache fields start empty.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region

#Region "properties"
    ''' <summary>
    ''' Typed view of ContType for callers that need ObjectItem members such as ObjectTypeKey.
    ''' </summary>
    Public ReadOnly Property ObjectItem As ObjectItem
        Get
            ' TryCast yields Nothing when ContType is missing or is not an ObjectItem. In that
            ' case the cache stays empty and the cast is retried on every read.
            If _objectItem Is Nothing Then _objectItem = TryCast(ContType, ObjectItem)
            ' Once filled, the cached item is returned until a ContType change clears it.
            Return _objectItem
        End Get
    End Property

    ''' <summary>
    ''' Convenience accessor for the container's object type. OnPropertyChanged re-announces it when
    ''' ContType changes.
    ''' </summary>
    Public ReadOnly Property ObjectTypeKey As Guid
        Get
            ' Guards against a missing or non-ObjectItem container type before dereferencing.
            If ObjectItem Is Nothing Then
                ' Nothing in a Guid-returning property yields the default Guid value, not a null,
                ' so callers get a Guid either way.
                Return Nothing
            Else
                ' Delegates to the cached ObjectItem, so the value follows the current ContType
                ' only after the cache has been reset.
                Return ObjectItem.ObjectTypeKey
            End If
        End Get
    End Property
#End Region

#Region "methods"
    ''' <summary>
    ''' trigger by changing property
    ''' </summary>
    ''' <param name="propertyName"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
        ' The base notification runs first, so listeners see the changed property before the
        ' dependent ones below.
        MyBase.OnPropertyChanged(propertyName)
        ' Only ContType has derived properties in this class; every other property name needs
        ' nothing beyond the base notification.
        Select Case propertyName
            ' ContTypeKey's setter hands SetRowValue the related name "ContType", which ties key
            ' changes to this branch.
            Case "ContType"
                ' Dropping the cache forces the next ObjectItem read to cast the new ContType;
                ' without it ObjectItem and ObjectTypeKey would keep showing the previous
                ' container.
                _objectItem = Nothing
                ' Bound views refresh ObjectItem and ObjectTypeKey only if they are told these
                ' derived values changed.
                MyBase.OnPropertyChanged("ObjectItem")
                MyBase.OnPropertyChanged("ObjectTypeKey")
        End Select
    End Sub

    ''' <summary>
    ''' Builds the string OnBeforeSaving stores in HashCode by appending the identifying fields in a
    ''' fixed order with no separators. Any change to the order or format changes every newly saved
    ''' HashCode.
    ''' </summary>
    Public Function CreateHashCode() As String
        Dim oText As New Text.StringBuilder
        ' Each Guid appends in its default hyphenated form of 36 characters.
        oText.Append(AdrKey.ToString)
        ' AdrInvKey is nullable; a Nullable without a value turns into an empty string here, so a
        ' missing invoice address adds nothing.
        oText.Append(AdrInvKey.ToString)
        ' The container type and tour keys are non-nullable Guids and always contribute 36
        ' characters each.
        oText.Append(ContTypeKey.ToString)
        oText.Append(TourKey.ToString)
        ' ContToAdrTourKey is nullable and, like AdrInvKey, adds nothing when unset.
        oText.Append(ContToAdrTourKey.ToString)
        ' The invariant general format (month/day/year with 24-hour time and seconds) keeps the
        ' text identical whatever the current culture, so the same record yields the same string
        ' on any machine.
        oText.Append(CleanDate.ToString("G", Globalization.DateTimeFormatInfo.InvariantInfo))
        ' A Nothing CleanID appends nothing, so a record without a scan ID simply has a shorter
        ' string.
        oText.Append(CleanID)
        ' NbrCleaned is a nullable Integer; without a value it is boxed to Nothing and appends
        ' nothing. Otherwise its digits are appended.
        oText.Append(NbrCleaned)
        ' The company number scopes the string to the manager's company, so identical data under
        ' two companies gives different hashes.
        oText.Append(Manager.CompanyNr)
        Return oText.ToString
    End Function


    ''' <summary>
    ''' Builds a display text from container type, count and scan ID. For example, container text
    ''' "Tonne 240", count 3 and scan ID "A17" give "Tonne 240 - 3 - A17". Without a container the
    ''' result is "3 - A17".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim desc As New Text.StringBuilder
        ' ContType triggers its lazy lookup here, so this getter can reach the parts manager on
        ' first use.
        If Not ContType Is Nothing Then desc.Append(ContType.ToString)
        ' The separator is added only when the container text was non-empty, so the result never
        ' starts with " - ".
        If desc.Length > 0 Then
            desc.Append(" - ")
        End If
        ' A NbrCleaned without a value appends nothing. Container "Tonne 240" with no count and
        ' scan ID "A17" therefore becomes "Tonne 240 -  - A17".
        desc.Append(NbrCleaned)
        ' A blank or whitespace-only scan ID is left out together with its separator.
        If Not String.IsNullOrWhiteSpace(CleanID) Then
            desc.Append(" - ")
            desc.Append(CleanID)
        End If
        Return desc.ToString()
    End Function

    ''' <summary>
    ''' Returns True unless the scan ID duplicates another record on the same calendar date. On a
    ''' duplicate it sets a column error on CleanID and returns False.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        ' Assigning the function name sets the default result; every path that does not reset it
        ' reports the record as valid.
        Validating = True
        ' The duplicate check runs only for a non-blank scan ID while the object is in edit mode;
        ' otherwise validation passes untouched.
        If Not String.IsNullOrWhiteSpace(CleanID) AndAlso Editing Then
            ' In-memory check against records already loaded in the owning collection, including
            ' unsaved ones the database query cannot see.
            If Not MyCollection Is Nothing AndAlso MyCollection.Count > 0 Then
                ' Matches on the date part only, so times on the same day still collide. It also
                ' requires the same CleanID and a different Key, so the record never matches
                ' itself.
                Dim _item = CType(MyCollection, IEnumerable).Cast(Of Cleaned).Where(Function(itm) itm.CleanDate.Date = CleanDate.Date AndAlso itm.CleanID = CleanID AndAlso Not itm.Key = Key).FirstOrDefault

                ' FirstOrDefault returns Nothing when no sibling matches, so the database check
                ' below runs next.
                If Not _item Is Nothing Then
                    ' The message receives the scan ID, the date and the conflicting sibling's
                    ' Adr. Adr may be Nothing if its address lookup failed.
                    SetColumnError(String.Format(ContainersCleaningStrings.ErrorScanIdAlreadyRecordedOnDateForLocation, CleanID, CleanDate, _item.Adr), NameOf(CleanID))
                    Validating = False
                    ' Leaving early skips the database query once a local conflict is known.
                    Exit Function
                End If
            End If
            ' The database check also runs when the collection is Nothing, empty or free of
            ' conflicts. The returned address key is meaningful only when existsScanId is True.
            Dim _adrKey = ExistDateAndScanID(CleanDate, CleanID)
            ' existsScanId was set by the call just above, not by an earlier validation.
            If existsScanId Then
                ' The address is looked up again only when none is cached or the conflicting key
                ' changed, which saves a lookup when the same conflict is validated repeatedly.
                If extAdr Is Nothing OrElse lastAdrKey <> _adrKey Then
                    lastAdrKey = _adrKey
                    ' FindItem may return Nothing, for example for an address not loaded in the
                    ' address manager. The branch below handles that case.
                    extAdr = Manager.Application.AddressManager.Addresses.FindItem("Key", _adrKey)
                End If
                ' Formatting extAdr calls its ToString, so the message shows the address as that
                ' type renders itself.
                If Not extAdr Is Nothing Then
                    SetColumnError(String.Format(ContainersCleaningStrings.ErrorScanIdAlreadyRecordedOnDateForLocation, CleanID, CleanDate, extAdr), NameOf(CleanID))
                Else
                    ' Falls back to the literal "Unbekannt" when the conflicting record's address
                    ' cannot be resolved, so the user still sees the error.
                    SetColumnError(String.Format(ContainersCleaningStrings.ErrorScanIdAlreadyRecordedOnDateForLocation, CleanID, CleanDate, "Unbekannt"), NameOf(CleanID))
                End If
                ' Both branches mark the record invalid; only the wording of the message differs.
                Validating = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Asks the database whether another tblCleaned row has this date and scan ID. It returns that
    ''' row's address key and records in existsScanId whether any row was found.
    ''' </summary>
    Private Function ExistDateAndScanID(cleanDate As Date, scanId As String) As Guid
        ' GetInstance supplies the shared data access object that both builds and runs the
        ' statement.
        Dim dal = GallanixDataSet.GetInstance
        ' The named statement "GetByDateAndScanID" for the "Cleaned" table is filled with the
        ' date, the scan ID and this record's own Key.
        Dim sql = dal.GetSqlStr("Cleaned", "GetByDateAndScanID", cleanDate, scanId, Key)
        ' ExecuteScalar returns only the first column of the first row, so one match is enough to
        ' report a conflict.
        Dim obj = dal.ExecuteScalar(sql)
        ' Both Nothing (no row) and DBNull (a row with a null value) count as no conflict.
        If obj Is Nothing OrElse DBNull.Value.Equals(obj) Then
            existsScanId = False
            ' With no conflict the returned Guid is the default value and must be ignored;
            ' Validating relies on existsScanId instead.
            Return Nothing
        End If

        existsScanId = True
        ' The scalar is unboxed to Guid, which throws an InvalidCastException if the statement's
        ' first column is not a Guid.
        Return CType(obj, Guid)
    End Function

    Protected Overrides Function DeleteReferenceData() As Boolean
        'Do Delete Child Object if there are any
        Return True
    End Function

    Protected Overrides Function SaveReferenceData() As Boolean
        'Do Save Child Object if there are any
        Return True
    End Function
    ''' <summary>
    ''' HashCode is refreshed before the base call, so the row already holds the current value when
    ''' the base saving logic runs.
    ''' </summary>
    Protected Overrides Sub OnBeforeSaving(ByVal savingCancelEventArgs As SavingCancelEventArgs)
        ' The hash is rebuilt on every save, so edits to any contributing field are reflected in
        ' the stored HashCode.
        Me.HashCode = Me.CreateHashCode
        MyBase.OnBeforeSaving(savingCancelEventArgs)
    End Sub
#End Region

#Region "data properties"
    ''' <summary>
    ''' Primary key of the row, hidden from users and excluded from search and filter.
    ''' </summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True), Browsable(False)>
    Public Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
        Set(value As Guid)
            SetRowValue(Of Guid)("Key", value)
        End Set
    End Property

    ''' <summary>
    ''' Raw foreign key to tblAddresses. It is hidden and not editable in the grid; the Adr property
    ''' below is the visible column for the same field.
    ''' </summary>
    <DisplayName("Adresse"), Description("Feld: AdrKey. Key to Adresss <caption=Adresse> <fielduse=edit> <prompt=Adresskey> <sort=2>")>
    <Display(Name:="Adresse", Description:="Key to Adresss", ShortName:="Adresse", Prompt:="Adresskey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property AdrKey As Guid
        Get
            Return GetRowValue(Of Guid)("AdrKey")
        End Get
        Set(value As Guid)
            ' The related name "Adr" goes along with the value, pairing this key with the relation
            ' read by the Adr getter.
            SetRowValue(Of Guid)("AdrKey", value, "Adr")
        End Set
    End Property

    ''' <summary>
    ''' Visible, editable column for AdrKey that resolves the key to an address object.
    ''' </summary>
    <DisplayName("Adresse"), Description("Feld: AdrKey. Key to Adresss <caption=Adresse> <fielduse=edit> <prompt=Adresskey> <sort=2>")>
    <Display(Name:="Adresse", Description:="Key to Adresss", ShortName:="Adresse", Prompt:="Adresskey", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdrKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Adr As DataRowObject
        Get
            ' The lookup runs only while no related object is cached.
            If GetRelObject(Of DataRowObject)("Adr") Is Nothing Then
                ' Each missing manager returns Nothing without caching anything, so a later read
                ' tries again.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                ' Caches whatever FindItem returns. If the address is not found the cache remains
                ' empty and the lookup repeats on every read.
                SetRelObject("Adr", Manager.Application.AddressManager.Addresses.FindItem("Key", AdrKey))
            End If
            Return GetRelObject(Of DataRowObject)("Adr")
        End Get
    End Property

    ''' <summary>
    ''' Nullable foreign key to the invoice address; the AdrInv property below is its visible
    ''' column.
    ''' </summary>
    <DisplayName("Rechnungsadresse"), Description("Feld: AdrInvKey. Key to invoiceadresss <caption=Rechnungsadresse> <fielduse=edit> <prompt=Adresskey> <sort=3>")>
    <Display(Name:="Rechnungsadresse", Description:="Key to invoiceadresss", ShortName:="Rechnungsadresse", Prompt:="Adresskey", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="AdrInvKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property AdrInvKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("AdrInvKey")
        End Get
        Set(value As Guid?)
            ' The related name "AdrInv" pairs this key with the AdrInv relation.
            SetRowValue(Of Guid?)("AdrInvKey", value, "AdrInv")
        End Set
    End Property

    <DisplayName("Rechnungsadresse"), Description("Feld: AdrInvKey. Key to invoiceadresss <caption=Rechnungsadresse> <fielduse=edit> <prompt=Adresskey> <sort=3>")>
    <Display(Name:="Rechnungsadresse", Description:="Key to invoiceadresss", ShortName:="Rechnungsadresse", Prompt:="Adresskey", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdrInvKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblAddresses", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property AdrInv As DataRowObject
        Get
            ' Same lazy pattern as Adr, using the invoice address key.
            If GetRelObject(Of DataRowObject)("AdrInv") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.AddressManager Is Nothing Then Return Nothing
                ' AdrInvKey is passed as its nullable value, so a record without an invoice
                ' address gets whatever FindItem returns for that.
                SetRelObject("AdrInv", Manager.Application.AddressManager.Addresses.FindItem("Key", AdrInvKey))
            End If
            Return GetRelObject(Of DataRowObject)("AdrInv")
        End Get
    End Property

    ''' <summary>
    ''' Foreign key to tblTours, hidden; Tour below is the visible column.
    ''' </summary>
    <DisplayName("Tour"), Description("Feld: TourKey. Key to tour <caption=Tour> <fielduse=edit> <prompt=Key to Containertour> <sort=4>")>
    <Display(Name:="Tour", Description:="Key to tour", ShortName:="Tour", Prompt:="Key to Containertour", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property TourKey As Guid
        Get
            Return GetRowValue(Of Guid)("TourKey")
        End Get
        Set(value As Guid)
            ' The related name "Tour" pairs this key with the Tour relation.
            SetRowValue(Of Guid)("TourKey", value, "Tour")
        End Set
    End Property

    <DisplayName("Tour"), Description("Feld: TourKey. Key to tour <caption=Tour> <fielduse=edit> <prompt=Key to Containertour> <sort=4>")>
    <Display(Name:="Tour", Description:="Key to tour", ShortName:="Tour", Prompt:="Key to Containertour", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TourKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTours", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property Tour As Tour
        Get
            ' Unlike the address relations, tours come from the manager's own Tours collection.
            If GetRelObject(Of Tour)("Tour") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Only Manager is checked, because no application-level manager is involved.
                SetRelObject("Tour", Manager.Tours.FindItem("Key", TourKey))
            End If
            Return GetRelObject(Of Tour)("Tour")
        End Get
    End Property

    ''' <summary>
    ''' Foreign key to tblObjectItems identifying the container type; ContType below is the visible
    ''' column.
    ''' </summary>
    <DisplayName("Behälter"), Description("Feld: ContTypeKey. Key to table tblObjectItems <caption=Behälter> <fielduse=edit> <prompt=Behälter wählen...> <sort=5>")>
    <Display(Name:="Behälter", Description:="Key to table tblObjectItems", ShortName:="Behälter", Prompt:="Behälter wählen...", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property ContTypeKey As Guid
        Get
            Return GetRowValue(Of Guid)("ContTypeKey")
        End Get
        Set(value As Guid)
            ' The related name "ContType" matches the case handled in OnPropertyChanged, which
            ' clears the ObjectItem cache.
            SetRowValue(Of Guid)("ContTypeKey", value, "ContType")
        End Set
    End Property

    <DisplayName("Behälter"), Description("Feld: ContTypeKey. Key to table tblObjectItems <caption=Behälter> <fielduse=edit> <prompt=Behälter wählen...> <sort=5>")>
    <Display(Name:="Behälter", Description:="Key to table tblObjectItems", ShortName:="Behälter", Prompt:="Behälter wählen...", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ContTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblObjectItems", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property ContType As DataRowObject
        Get
            ' ObjectItem reads this getter, so the first ObjectItem read can trigger the parts
            ' manager lookup.
            If GetRelObject(Of DataRowObject)("ContType") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.PartsManager Is Nothing Then Return Nothing
                ' The container is looked up among the parts manager's object items; ObjectItem
                ' then narrows it with TryCast.
                SetRelObject("ContType", Manager.Application.PartsManager.ObjectItems.FindItem("Key", ContTypeKey))
            End If
            Return GetRelObject(Of DataRowObject)("ContType")
        End Get
    End Property

    ''' <summary>
    ''' Nullable count of cleaned containers. A record may carry no count, which ToString and
    ''' CreateHashCode both handle.
    ''' </summary>
    <DisplayName("Anz"), Description("Feld: NbrCleaned. Nbr of Cleaned Containers <caption=Anz> <fielduse=edit> <prompt=Anzahl Container gereinigt> <sort=6>")>
    <Display(Name:="Anz", Description:="Nbr of Cleaned Containers", ShortName:="Anz", Prompt:="Anzahl Container gereinigt", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="NbrCleaned", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property NbrCleaned As Integer?
        Get
            Return GetRowValue(Of Integer?)("NbrCleaned")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("NbrCleaned", value)
        End Set
    End Property

    ''' <summary>
    ''' Optional scan identifier, up to 25 characters. Validating enforces one use per calendar date
    ''' when it is set.
    ''' </summary>
    <DisplayName("Scan-ID"), Description("Feld: CleanID. Scan ID if available <caption=Scan-ID> <fielduse=edit> <prompt=Scan-ID> <sort=7>")>
    <Display(Name:="Scan-ID", Description:="Scan ID if available", ShortName:="Scan-ID", Prompt:="Scan-ID", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CleanID", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True), Browsable(True)>
    Public Property CleanID As String
        Get
            Return GetRowValue(Of String)("CleanID")
        End Get
        Set(value As String)
            SetRowValue(Of String)("CleanID", value)
        End Set
    End Property

    ''' <summary>
    ''' Cleaning date and time. CreateHashCode includes the time, while Validating compares only the
    ''' date part.
    ''' </summary>
    <DisplayName("Reinigungsdatum"), Description("Feld: CleanDate. Date of Cleaning <caption=Reinigungsdatum> <fielduse=edit> <prompt=Datum der Reinigung> <sort=8>")>
    <Display(Name:="Reinigungsdatum", Description:="Date of Cleaning", ShortName:="Reinigungsdatum", Prompt:="Datum der Reinigung", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CleanDate", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property CleanDate As Date
        Get
            ' An empty column yields the fixed fallback date given here instead of failing.
            Return GetRowValue(Of Date)("CleanDate", New Date(1900, 1, 1, 0, 0, 0))
        End Get
        Set(value As Date)
            SetRowValue(Of Date)("CleanDate", value)
        End Set
    End Property

    ''' <summary>
    ''' Individual price, read as zero when the column is empty.
    ''' </summary>
    <DisplayName("Ind. Preis 1"), Description("Feld: Price1. individual price 1 <caption=Ind. Preis 1> <fielduse=edit> <prompt=Individueller Preis 1> <sort=9>")>
    <Display(Name:="Ind. Preis 1", Description:="individual price 1", ShortName:="Ind. Preis 1", Prompt:="Individueller Preis 1", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Price1", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True), Browsable(True)>
    Public Property Price1 As Decimal
        Get
            Return GetRowValue(Of Decimal)("Price1", Decimal.Zero)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("Price1", value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable key to tblTextBlocks for alternative invoice text, shown as a drop-down through
    ''' TextCode1.
    ''' </summary>
    <DisplayName("Textcode 1"), Description("Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 1> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=10>")>
    <Display(Name:="Textcode 1", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 1", Prompt:="Texcode für alternativen Text", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TextCode1Key", Usage:=Usage.DropDownText, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property TextCode1Key As Guid?
        Get
            Return GetRowValue(Of Guid?)("TextCode1Key")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("TextCode1Key", value, "TextCode1")
        End Set
    End Property

    ''' <summary>
    ''' Resolves TextCode1Key through the base data manager's text blocks, cached like the other
    ''' relations.
    ''' </summary>
    <DisplayName("Textcode 1"), Description("Feld: TextCode1Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 1> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=10>")>
    <Display(Name:="Textcode 1", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 1", Prompt:="Texcode für alternativen Text", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TextCode1Key", Usage:=Usage.DropDownText, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property TextCode1 As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("TextCode1") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                ' TextCode1Key is nullable and passed as-is to FindItem.
                SetRelObject("TextCode1", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", TextCode1Key))
            End If
            Return GetRelObject(Of DataRowObject)("TextCode1")
        End Get
    End Property

    ''' <summary>
    ''' Second individual price, read as zero when the column is empty.
    ''' </summary>
    <DisplayName("Ind. Preis 2"), Description("Feld: Price2. individual price 2 <caption=Ind. Preis 2> <fielduse=edit> <prompt=Individueller Preis 2> <sort=11>")>
    <Display(Name:="Ind. Preis 2", Description:="individual price 2", ShortName:="Ind. Preis 2", Prompt:="Individueller Preis 2", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Price2", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True), Browsable(True)>
    Public Property Price2 As Decimal
        Get
            Return GetRowValue(Of Decimal)("Price2", Decimal.Zero)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("Price2", value)
        End Set
    End Property

    ''' <summary>
    ''' Second nullable key to tblTextBlocks for alternative invoice text.
    ''' </summary>
    <DisplayName("Textcode 2"), Description("Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 2> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=12>")>
    <Display(Name:="Textcode 2", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 2", Prompt:="Texcode für alternativen Text", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="TextCode2Key", Usage:=Usage.DropDownText, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property TextCode2Key As Guid?
        Get
            Return GetRowValue(Of Guid?)("TextCode2Key")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("TextCode2Key", value, "TextCode2")
        End Set
    End Property

    ''' <summary>
    ''' Resolves TextCode2Key the same way TextCode1 resolves its key.
    ''' </summary>
    <DisplayName("Textcode 2"), Description("Feld: TextCode2Key. Key to tblTextblocks, Used for alternative Text on invoice <caption=Textcode 2> <fielduse=ddt> <prompt=Texcode für alternativen Text> <sort=12>")>
    <Display(Name:="Textcode 2", Description:="Key to tblTextblocks, Used for alternative Text on invoice", ShortName:="Textcode 2", Prompt:="Texcode für alternativen Text", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="TextCode2Key", Usage:=Usage.DropDownText, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblTextBlocks", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property TextCode2 As DataRowObject
        Get
            If GetRelObject(Of DataRowObject)("TextCode2") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.BaseDataManager Is Nothing Then Return Nothing
                SetRelObject("TextCode2", Manager.Application.BaseDataManager.TextBlocks.FindItem("Key", TextCode2Key))
            End If
            Return GetRelObject(Of DataRowObject)("TextCode2")
        End Get
    End Property

    ''' <summary>
    ''' Flag read as False when the column is empty; it sits alongside DistancePrice.
    ''' </summary>
    <DisplayName("Distanzpreis"), Description("Feld: DistancePricing. Distance priceing <caption=Distanzpreis> <fielduse=edit> <prompt=Distanzpreise> <sort=13>")>
    <Display(Name:="Distanzpreis", Description:="Distance priceing", ShortName:="Distanzpreis", Prompt:="Distanzpreise", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DistancePricing", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property DistancePricing As Boolean
        Get
            Return GetRowValue(Of Boolean)("DistancePricing", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("DistancePricing", value)
        End Set
    End Property

    ''' <summary>
    ''' Distance price, read as zero when the column is empty.
    ''' </summary>
    <DisplayName("Distanceprice"), Description("Feld: DistancePrice. Pice for Ditsnce individual price 2 <caption=Distanceprice> <fielduse=edit> <prompt=Price for Distance> <sort=14>")>
    <Display(Name:="Distanceprice", Description:="Pice for Ditsnce individual price 2", ShortName:="Distanceprice", Prompt:="Price for Distance", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DistancePrice", Usage:=Usage.Edit, MaxLength:=19)>
    <Editable(True), Browsable(True)>
    Public Property DistancePrice As Decimal
        Get
            Return GetRowValue(Of Decimal)("DistancePrice", Decimal.Zero)
        End Get
        Set(value As Decimal)
            SetRowValue(Of Decimal)("DistancePrice", value)
        End Set
    End Property

    ''' <summary>
    ''' Flag read as False when the column is empty.
    ''' </summary>
    <DisplayName("nur gereinigt"), Description("Feld: CleanedOnly. <caption=nur gereinigt> <fielduse=edit> <prompt=nur gereinigt> <sort=15>")>
    <Display(Name:="nur gereinigt", ShortName:="nur gereinigt", Prompt:="nur gereinigt", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="CleanedOnly", Usage:=Usage.Edit)>
    <Editable(True), Browsable(True)>
    Public Property CleanedOnly As Boolean
        Get
            Return GetRowValue(Of Boolean)("CleanedOnly", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("CleanedOnly", value)
        End Set
    End Property

    ''' <summary>
    ''' Creator name, hidden and limited to 25 characters; it is stored as set and not filled in by
    ''' this class.
    ''' </summary>
    <DisplayName("Ersteller"), Description("Feld: Creator. <caption=Ersteller> <fielduse=hidden> <prompt=Datenersteller> <sort=16>")>
    <Display(Name:="Ersteller", ShortName:="Ersteller", Prompt:="Datenersteller", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Creator", Usage:=Usage.Hidden, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property Creator As String
        Get
            Return GetRowValue(Of String)("Creator")
        End Get
        Set(value As String)
            SetRowValue(Of String)("Creator", value)
        End Set
    End Property

    ''' <summary>
    ''' View-only billing flag (Editable(False)); it is not part of CreateHashCode.
    ''' </summary>
    <DisplayName("Fakturiert"), Description("Feld: Invoiced. <caption=Fakturiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits Fakturiert wurde> <sort=17>")>
    <Display(Name:="Fakturiert", ShortName:="Fakturiert", Prompt:="Flag ob der Datensatz bereits Fakturiert wurde", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Invoiced", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public Property Invoiced As Boolean
        Get
            Return GetRowValue(Of Boolean)("Invoiced", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Invoiced", value)
        End Set
    End Property

    ''' <summary>
    ''' View-only invoice number, up to 25 characters.
    ''' </summary>
    <DisplayName("Fakturanummer"), Description("Feld: InvoiceNbr. <caption=Fakturanummer> <fielduse=view> <prompt=Nummer der Faktura> <sort=18>")>
    <Display(Name:="Fakturanummer", ShortName:="Fakturanummer", Prompt:="Nummer der Faktura", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="InvoiceNbr", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public Property InvoiceNbr As String
        Get
            Return GetRowValue(Of String)("InvoiceNbr")
        End Get
        Set(value As String)
            SetRowValue(Of String)("InvoiceNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Declared as a foreign key to RunNr in tblInvoiceRuns, but the setter passes no related name
    ''' and no related-object property exists for it.
    ''' </summary>
    <DisplayName("Fakturalaufnummer"), Description("Feld: InvoiceRunNbr. <caption=Fakturalaufnummer> <fielduse=view> <prompt=Faktura Laufnummer> <sort=19>")>
    <Display(Name:="Fakturalaufnummer", ShortName:="Fakturalaufnummer", Prompt:="Faktura Laufnummer", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="InvoiceRunNbr", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblInvoiceRuns", PkFieldName:="RunNr")>
    <Editable(False), Browsable(False)>
    Public Property InvoiceRunNbr As Integer?
        Get
            Return GetRowValue(Of Integer?)("InvoiceRunNbr")
        End Get
        Set(value As Integer?)
            SetRowValue(Of Integer?)("InvoiceRunNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' View-only flag, read as False when the column is empty.
    ''' </summary>
    <DisplayName("Abgeschlossen"), Description("Feld: Closed. <caption=Abgeschlossen> <fielduse=view> <prompt=Flag ob der Datensatz bereits abgeschlossen wurde> <sort=20>")>
    <Display(Name:="Abgeschlossen", ShortName:="Abgeschlossen", Prompt:="Flag ob der Datensatz bereits abgeschlossen wurde", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Closed", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public Property Closed As Boolean
        Get
            Return GetRowValue(Of Boolean)("Closed", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Closed", value)
        End Set
    End Property

    ''' <summary>
    ''' View-only flag, read as False when the column is empty.
    ''' </summary>
    <DisplayName("Exportiert"), Description("Feld: Exported. <caption=Exportiert> <fielduse=view> <prompt=Flag ob der Datensatz bereits exportiert wurde> <sort=21>")>
    <Display(Name:="Exportiert", ShortName:="Exportiert", Prompt:="Flag ob der Datensatz bereits exportiert wurde", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Exported", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public Property Exported As Boolean
        Get
            Return GetRowValue(Of Boolean)("Exported", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Exported", value)
        End Set
    End Property

    ''' <summary>
    ''' View-only flag stored in the row; this class does not filter on it.
    ''' </summary>
    <DisplayName("Gelöscht"), Description("Feld: Deleted. <caption=Gelöscht> <fielduse=view> <prompt=Datensatz ist gelöscht> <sort=22>")>
    <Display(Name:="Gelöscht", ShortName:="Gelöscht", Prompt:="Datensatz ist gelöscht", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Deleted", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public Property Deleted As Boolean
        Get
            Return GetRowValue(Of Boolean)("Deleted", False)
        End Get
        Set(value As Boolean)
            SetRowValue(Of Boolean)("Deleted", value)
        End Set
    End Property

    ''' <summary>
    ''' Nullable hidden key to tblContToAdrTour; it also contributes to CreateHashCode.
    ''' </summary>
    <DisplayName("Container"), Description("Feld: ContToAdrTourKey. Key to cont to adr tour <caption=Container> <fielduse=hidden> <prompt=Key to ContToAdrTour> <sort=23>")>
    <Display(Name:="Container", Description:="Key to cont to adr tour", ShortName:="Container", Prompt:="Key to ContToAdrTour", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContToAdrTourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key")>
    <Editable(False), Browsable(False)>
    Public Property ContToAdrTourKey As Guid?
        Get
            Return GetRowValue(Of Guid?)("ContToAdrTourKey")
        End Get
        Set(value As Guid?)
            SetRowValue(Of Guid?)("ContToAdrTourKey", value, "ContToAdrTour")
        End Set
    End Property

    ''' <summary>
    ''' Resolves ContToAdrTourKey through the manager's own ContToAdrTours collection.
    ''' </summary>
    <DisplayName("Container"), Description("Feld: ContToAdrTourKey. Key to cont to adr tour <caption=Container> <fielduse=hidden> <prompt=Key to ContToAdrTour> <sort=23>")>
    <Display(Name:="Container", Description:="Key to cont to adr tour", ShortName:="Container", Prompt:="Key to ContToAdrTour", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="ContToAdrTourKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblContToAdrTour", PkFieldName:="Key")>
    <Editable(True), Browsable(True)>
    Public ReadOnly Property ContToAdrTour As ContToAdrTour
        Get
            If GetRelObject(Of ContToAdrTour)("ContToAdrTour") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                ' Only Manager is checked before the lookup; a key without a value is passed to
                ' FindItem as-is.
                SetRelObject("ContToAdrTour", Manager.ContToAdrTours.FindItem("Key", ContToAdrTourKey))
            End If
            Return GetRelObject(Of ContToAdrTour)("ContToAdrTour")
        End Get
    End Property

    ''' <summary>
    ''' Stored result of CreateHashCode, written in OnBeforeSaving, so any value set directly is
    ''' overwritten on the next save.
    ''' </summary>
    <DisplayName("Hashcode"), Description("Feld: HashCode. key to check uniqnes as example for suppres doubled saving <caption=Hashcode> <fielduse=hidden> <prompt=Eindeutiger Key des Records> <sort=24>")>
    <Display(Name:="Hashcode", Description:="key to check uniqnes as example for suppres doubled saving", ShortName:="Hashcode", Prompt:="Eindeutiger Key des Records", Order:=24, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="HashCode", Usage:=Usage.Hidden, MaxLength:=1000, NoSearch:=True, NoFilter:=True)>
    <Editable(True), Browsable(True)>
    Public Property HashCode As String
        Get
            Return GetRowValue(Of String)("HashCode")
        End Get
        Set(value As String)
            SetRowValue(Of String)("HashCode", value)
        End Set
    End Property

    ''' <summary>
    ''' Read-only; the class provides no setter, so the value comes only from the row data.
    ''' </summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=26>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' An empty column yields the same fixed fallback date as CleanDate.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Read-only name of the last editor.
    ''' </summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=27>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False), Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Falls back to "sys" when the column is empty.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Alias for Manager kept for callers; Obsolete with False produces a compiler warning, not an
    ''' error.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property ContainersCleaningManager As ContainersCleaningManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Exposes the instance itself as a browsable read-only property.
    ''' </summary>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself As Cleaned
        Get
            Return Me
        End Get
    End Property
#End Region

End Class
