Imports System.ComponentModel

''' <summary>
''' The OverwriteChanges conflict option asks for ADO.NET's key-only matching on update and
''' delete. A concurrent edit to the same device is therefore not detected, and the last save
''' wins.
''' </summary>
<System.ComponentModel.DisplayName("Mobilgeräte")>
<System.ComponentModel.Description("Tabelle: tblDevices. Table for defining used devices like mobile scanners, Smartphones, RFID Readers, etc.")>
<Ixtelix.Data.GridEditableAttribute(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblDevices", DataTableName:="Devices", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Device
    Inherits Ixtelix.Data.DataRowObject(Of TechnicalDataManager)

#Region " Method "

    ''' <summary>
    ''' The display text is the device name. The name has a "" fallback, so an unnamed device
    ''' shows as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DeviceName
    End Function

#End Region

#Region " Inherits Methods "

    ''' <summary>
    ''' Always returns True, so this class adds no checks of its own. Limits such as MaxLength
    ''' 25 or IsUnique on DeviceName are declared only in the member metadata.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Always returns True and touches none of the child collections. Protocol details, scanned
    ''' items and device data are not removed from here when a device is deleted.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Always returns True and writes none of the child collections. Pending changes in them
    ''' are not saved by this method.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

#End Region

#Region "Child Object's"

    ''' <summary>
    ''' Returns the related kPITables "Protokolldetails" for this item.
    ''' <para>Child table of kPITables "Device" for this item.</para>
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DisplayName("Protokolldetails")>
    Public ReadOnly Property ProtocolDetails() As Api.TechnicalData.ProtocolDetails
        Get
            ' The child collection is created on first access, bound to this device's manager
            ' and to this device. It is stored under the property's own name, so later reads
            ' return the same instance.
            If Me.GetRelObject(Of ProtocolDetails)(NameOf(ProtocolDetails)) Is Nothing Then
                Me.SetRelObject(NameOf(ProtocolDetails), New Api.TechnicalData.ProtocolDetails(Me.Manager, Me))
            End If
            ' The value is re-read through GetRelObject rather than returning the new instance
            ' directly, so the caller always gets whatever is stored under this key.
            Return Me.GetRelObject(Of ProtocolDetails)(NameOf(ProtocolDetails))
        End Get
    End Property

    ''' <summary>
    ''' Returns the related kPITables "GescannteObjekte" for this item.
    ''' <para>Child table of kPITables "Device" for this item.</para>
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DisplayName("Gescannte Behälter")>
    Public ReadOnly Property ScanedObjectItems() As Api.TechnicalData.ScanedObjectItems
        Get
            ' This uses the same lazy create-once pattern as ProtocolDetails, keyed by
            ' NameOf(ScanedObjectItems).
            If Me.GetRelObject(Of ScanedObjectItems)(NameOf(ScanedObjectItems)) Is Nothing Then
                Me.SetRelObject(NameOf(ScanedObjectItems), New Api.TechnicalData.ScanedObjectItems(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of ScanedObjectItems)(NameOf(ScanedObjectItems))
        End Get
    End Property

    ''' <summary>
    ''' Returns the related kPITables "Mobildaten" for this item.
    ''' <para>Child table of kPITables "Device" for this item.</para>
    ''' </summary>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.DisplayName("Mobildateien")>
    Public ReadOnly Property DeviceDatas() As Api.TechnicalData.DeviceDatas
        Get
            ' This uses the same lazy create-once pattern as ProtocolDetails, keyed by
            ' NameOf(DeviceDatas).
            If Me.GetRelObject(Of DeviceDatas)(NameOf(DeviceDatas)) Is Nothing Then
                Me.SetRelObject(NameOf(DeviceDatas), New Api.TechnicalData.DeviceDatas(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of DeviceDatas)(NameOf(DeviceDatas))
        End Get
    End Property

#End Region

#Region "Table Members"

    ''' <summary>
    ''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
    ''' </summary>
    ''' <value>The Key of this Item.</value>
    ''' <returns>A System.Guid structure.</returns>
    <Browsable(False)>
    <System.ComponentModel.DisplayName("Key")>
    <System.ComponentModel.Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Key", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    Public ReadOnly Property Key() As Guid
        Get
            ' Read-only primary key. There is no setter in this class, so the key is never
            ' changed through this object.
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property

    ''' <summary>
    ''' Feld: DeviceName. Identification name of the device <caption=Name> <fielduse=edit> <prompt=Name bzw. ID des Gerätes..> <sort=2>
    ''' </summary>
    ''' <value>The Name of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Name")>
    <System.ComponentModel.Description("Feld: DeviceName. Identification name of the device <caption=Name> <fielduse=edit> <prompt=Name bzw. ID des Gerätes..> <sort=2>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Name", Description:="Identification name of the device", ShortName:="Name", Prompt:="Name bzw. ID des Gerätes..", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeviceName", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25, IsUnique:=True)>
    Public Property DeviceName() As String
        Get
            ' "" is passed as the fallback, which is what ToString and lists show when the
            ' name is not set.
            Return GetRowValue(Of String)("DeviceName", "")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeviceName", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DeviceId. <caption=Geräte-ID> <fielduse=edit> <prompt=ID des Gerätes> <sort=3>
    ''' </summary>
    ''' <value>The DeviceId of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Geräte-ID")>
    <System.ComponentModel.Description("Feld: DeviceId. <caption=Geräte-ID> <fielduse=edit> <prompt=ID des Gerätes> <sort=3>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Geräte-ID", ShortName:="Geräte-ID", Prompt:="ID des Gerätes", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeviceId", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=15)>
    Public Property DeviceId() As String
        Get
            ' Unlike DeviceName, no fallback is passed here, so callers should not assume a
            ' non-empty string.
            Return GetRowValue(Of String)("DeviceId")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeviceId", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DeviceDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=4>
    ''' </summary>
    ''' <value>The DeviceDesc of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Beschreibung")>
    <System.ComponentModel.Description("Feld: DeviceDesc. <caption=Beschreibung> <fielduse=edit> <prompt=Beschreibung> <sort=4>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Beschreibung", ShortName:="Beschreibung", Prompt:="Beschreibung", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeviceDesc", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=250)>
    Public Property DeviceDesc() As String
        Get
            Return GetRowValue(Of String)("DeviceDesc")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeviceDesc", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: BuyDate. <caption=Kaufdatum> <fielduse=edit> <prompt=Kaufdatum> <format=d> <sort=5>
    ''' </summary>
    ''' <value>The BuyDate of this Item.</value>
    ''' <returns>A Nullable(Of Date) structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Kaufdatum")>
    <System.ComponentModel.Description("Feld: BuyDate. <caption=Kaufdatum> <fielduse=edit> <prompt=Kaufdatum> <format=d> <sort=5>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Kaufdatum", ShortName:="Kaufdatum", Prompt:="Kaufdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="BuyDate", Usage:=Ixtelix.Data.Usage.Edit, Format:="d")>
    Public Property BuyDate() As Nullable(Of Date)
        Get
            ' Nullable, so a device with no recorded purchase date stays Nothing instead of
            ' taking a placeholder date.
            Return GetRowValue(Of Nullable(Of Date))("BuyDate")
        End Get
        Set(ByVal value As Nullable(Of Date))
            SetRowValue(Of Nullable(Of Date))("BuyDate", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: WarrantyDate. <caption=Garantiedatum> <fielduse=edit> <prompt=Garantie bis> <format=d> <sort=6>
    ''' </summary>
    ''' <value>The WarrantyDate of this Item.</value>
    ''' <returns>A Nullable(Of Date) structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Garantiedatum")>
    <System.ComponentModel.Description("Feld: WarrantyDate. <caption=Garantiedatum> <fielduse=edit> <prompt=Garantie bis> <format=d> <sort=6>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Garantiedatum", ShortName:="Garantiedatum", Prompt:="Garantie bis", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="WarrantyDate", Usage:=Ixtelix.Data.Usage.Edit, Format:="d")>
    Public Property WarrantyDate() As Nullable(Of Date)
        Get
            ' Nullable like BuyDate. No ordering between the two dates is enforced here.
            Return GetRowValue(Of Nullable(Of Date))("WarrantyDate")
        End Get
        Set(ByVal value As Nullable(Of Date))
            SetRowValue(Of Nullable(Of Date))("WarrantyDate", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: SerialNbr. <caption=Serienummer> <fielduse=edit> <prompt=Serienummer> <sort=7>
    ''' </summary>
    ''' <value>The SerialNbr of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Serienummer")>
    <System.ComponentModel.Description("Feld: SerialNbr. <caption=Serienummer> <fielduse=edit> <prompt=Serienummer> <sort=7>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Serienummer", ShortName:="Serienummer", Prompt:="Serienummer", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="SerialNbr", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    Public Property SerialNbr() As String
        Get
            Return GetRowValue(Of String)("SerialNbr")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("SerialNbr", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: Supplier. Supplier without relation to adress table <caption=Liefrant> <fielduse=edit> <prompt=Lieferant> <sort=8>
    ''' </summary>
    ''' <value>The Supplier of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Liefrant")>
    <System.ComponentModel.Description("Feld: Supplier. Supplier without relation to adress table <caption=Liefrant> <fielduse=edit> <prompt=Lieferant> <sort=8>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Liefrant", Description:="Supplier without relation to adress table", ShortName:="Liefrant", Prompt:="Lieferant", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="Supplier", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    Public Property Supplier() As String
        Get
            Return GetRowValue(Of String)("Supplier")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("Supplier", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DeviceType. <caption=Geräteart> <fielduse=edit> <prompt=Art des Gerätes (z.B. Smartphone)> <sort=9>
    ''' </summary>
    ''' <value>The DeviceType of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Geräteart")>
    <System.ComponentModel.Description("Feld: DeviceType. <caption=Geräteart> <fielduse=edit> <prompt=Art des Gerätes (z.B. Smartphone)> <sort=9>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Geräteart", ShortName:="Geräteart", Prompt:="Art des Gerätes (z.B. Smartphone)", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeviceType", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=25)>
    Public Property DeviceType() As String
        Get
            Return GetRowValue(Of String)("DeviceType")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("DeviceType", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DigitalTypeKey. <caption=Digitalart> <fielduse=edit> <prompt=Digitalart des Gerätes (z.. Rfid, Barcode, etc.)> <sort=10>
    ''' </summary>
    ''' <value>The DigitalTypeKey of this Item.</value>
    ''' <returns>A Nullable(Of Guid) structure.</returns>
    <Browsable(False)>
    <System.ComponentModel.DisplayName("Digitalart")>
    <System.ComponentModel.Description("Feld: DigitalTypeKey. <caption=Digitalart> <fielduse=edit> <prompt=Digitalart des Gerätes (z.. Rfid, Barcode, etc.)> <sort=10>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Digitalart", ShortName:="Digitalart", Prompt:="Digitalart des Gerätes (z.. Rfid, Barcode, etc.)", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DigitalTypeKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDigitalTypes", PkFieldName:="Key")>
    Public Property DigitalTypeKey() As Nullable(Of Guid)
        Get
            ' This is the raw foreign key to tblDigitalTypes.Key. It is hidden and not
            ' editable, and the DigitalType property is what is displayed and filtered in its
            ' place.
            Return GetRowValue(Of Nullable(Of Guid))("DigitalTypeKey")
        End Get
        Set(ByVal value As Nullable(Of Guid))
            ' The third argument is "DigitalType", the same name the DigitalType property
            ' caches its looked-up object under. Keep the two names identical when renaming
            ' either one.
            SetRowValue(Of Nullable(Of Guid))("DigitalTypeKey", value, "DigitalType")
        End Set
    End Property

    ''' <summary>
    ''' Feld: DigitalTypeKey. <caption=Digitalart> <fielduse=edit> <prompt=Digitalart des Gerätes (z.. Rfid, Barcode, etc.)> <sort=10>
    ''' </summary>
    ''' <value>The DigitalType of this Item.</value>
    ''' <returns>A DigitalType object.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Digitalart")>
    <System.ComponentModel.Description("Feld: DigitalTypeKey. <caption=Digitalart> <fielduse=edit> <prompt=Digitalart des Gerätes (z.. Rfid, Barcode, etc.)> <sort=10>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Digitalart", ShortName:="Digitalart", Prompt:="Digitalart des Gerätes (z.. Rfid, Barcode, etc.)", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DigitalTypeKey", Usage:=Ixtelix.Data.Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDigitalTypes", PkFieldName:="Key")>
    Public ReadOnly Property DigitalType() As Api.TechnicalData.DigitalType
        Get
            ' The looked-up DigitalType is cached under NameOf(DigitalType). If FindItem finds
            ' nothing, the cached value stays Nothing, so the lookup runs again on every read
            ' until a match exists.
            If Me.GetRelObject(Of Api.TechnicalData.DigitalType)(NameOf(DigitalType)) Is Nothing Then
                ' Without a manager there is no DigitalTypes table to search. Nothing is
                ' returned and nothing is cached, so a later read retries once a manager is
                ' present.
                If Me.Manager Is Nothing Then Return Nothing
                ' The cast is needed to reach FindItem on the "Key" column. A Nothing
                ' DigitalTypeKey is passed through unchanged.
                Me.SetRelObject(NameOf(DigitalType), CType(Me.Manager.DigitalTypes, Ixtelix.Data.DataTableObject(Of Api.TechnicalData.DigitalType)).FindItem("Key", Me.DigitalTypeKey))
            End If
            Return Me.GetRelObject(Of Api.TechnicalData.DigitalType)(NameOf(DigitalType))
        End Get
    End Property

    ''' <summary>
    ''' Feld: OSType. <caption=Betriebssystem> <fielduse=edit> <prompt=Installiertes Betreibssytsem> <sort=11>
    ''' </summary>
    ''' <value>The OSType of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Betriebssystem")>
    <System.ComponentModel.Description("Feld: OSType. <caption=Betriebssystem> <fielduse=edit> <prompt=Installiertes Betreibssytsem> <sort=11>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Betriebssystem", ShortName:="Betriebssystem", Prompt:="Installiertes Betreibssytsem", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="OSType", Usage:=Ixtelix.Data.Usage.Edit, MaxLength:=50)>
    Public Property OSType() As String
        Get
            Return GetRowValue(Of String)("OSType")
        End Get
        Set(ByVal value As String)
            SetRowValue(Of String)("OSType", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ActivateMonitoring. Is monitored by the Mobile Monitor <caption=In Mobile Monitor sichtbar> <fielduse=edit> <prompt=Wird vom Mobilemonitor überwacht> <sort=12>
    ''' </summary>
    ''' <value>The ActivateMonitoring of this Item.</value>
    ''' <returns>A Boolean structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("In Mobile Monitor sichtbar")>
    <System.ComponentModel.Description("Feld: ActivateMonitoring. Is monitored by the Mobile Monitor <caption=In Mobile Monitor sichtbar> <fielduse=edit> <prompt=Wird vom Mobilemonitor überwacht> <sort=12>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="In Mobile Monitor sichtbar", Description:="Is monitored by the Mobile Monitor", ShortName:="In Mobile Monitor sichtbar", Prompt:="Wird vom Mobilemonitor überwacht", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ActivateMonitoring", Usage:=Ixtelix.Data.Usage.Edit)>
    Public Property ActivateMonitoring() As Boolean
        Get
            ' Falls back to False, so a device is not shown in the Mobile Monitor unless the
            ' flag is set.
            Return GetRowValue(Of Boolean)("ActivateMonitoring", False)
        End Get
        Set(ByVal value As Boolean)
            SetRowValue(Of Boolean)("ActivateMonitoring", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DeactivateScanEmptyCont. Deactivate scanning of empty containers <caption=Leere Behälter scannen deaktivieren> <fielduse=hidden> <prompt=Leere Behälter scannen deaktivieren> <sort=13>
    ''' </summary>
    ''' <value>The DeactivateScanEmptyCont of this Item.</value>
    ''' <returns>A Boolean structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Leere Behälter scannen deaktivieren")>
    <System.ComponentModel.Description("Feld: DeactivateScanEmptyCont. Deactivate scanning of empty containers <caption=Leere Behälter scannen deaktivieren> <fielduse=hidden> <prompt=Leere Behälter scannen deaktivieren> <sort=13>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Leere Behälter scannen deaktivieren", Description:="Deactivate scanning of empty containers", ShortName:="Leere Behälter scannen deaktivieren", Prompt:="Leere Behälter scannen deaktivieren", Order:=13, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DeactivateScanEmptyCont", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property DeactivateScanEmptyCont() As Boolean
        Get
            ' Falls back to False, so scanning of empty containers stays enabled unless the
            ' flag is set.
            Return GetRowValue(Of Boolean)("DeactivateScanEmptyCont", False)
        End Get
        Set(ByVal value As Boolean)
            SetRowValue(Of Boolean)("DeactivateScanEmptyCont", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: AllowOverwritingData. Allow overwriting of data <caption=Überschreiben von Daten zulassen> <fielduse=hidden> <prompt=Überschreiben von Daten zulassen> <sort=14>
    ''' </summary>
    ''' <value>The AllowOverwritingData of this Item.</value>
    ''' <returns>A Boolean structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Überschreiben von Daten zulassen")>
    <System.ComponentModel.Description("Feld: AllowOverwritingData. Allow overwriting of data <caption=Überschreiben von Daten zulassen> <fielduse=hidden> <prompt=Überschreiben von Daten zulassen> <sort=14>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Überschreiben von Daten zulassen", Description:="Allow overwriting of data", ShortName:="Überschreiben von Daten zulassen", Prompt:="Überschreiben von Daten zulassen", Order:=14, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="AllowOverwritingData", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property AllowOverwritingData() As Boolean
        Get
            ' Falls back to False, so overwriting data is refused unless the flag is set.
            Return GetRowValue(Of Boolean)("AllowOverwritingData", False)
        End Get
        Set(ByVal value As Boolean)
            SetRowValue(Of Boolean)("AllowOverwritingData", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: AllowDeleteScanId. Allow delete Scan-ID's <caption=Löschen von Scan-ID's zulassen> <fielduse=hidden> <prompt=Löschen von gescannten Objekten zulassen> <sort=15>
    ''' </summary>
    ''' <value>The AllowDeleteScanId of this Item.</value>
    ''' <returns>A Boolean structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Löschen von Scan-ID's zulassen")>
    <System.ComponentModel.Description("Feld: AllowDeleteScanId. Allow delete Scan-ID's <caption=Löschen von Scan-ID's zulassen> <fielduse=hidden> <prompt=Löschen von gescannten Objekten zulassen> <sort=15>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Löschen von Scan-ID's zulassen", Description:="Allow delete Scan-ID's", ShortName:="Löschen von Scan-ID's zulassen", Prompt:="Löschen von gescannten Objekten zulassen", Order:=15, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="AllowDeleteScanId", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property AllowDeleteScanId() As Boolean
        Get
            ' Falls back to False, so deleting scan IDs is refused unless the flag is set.
            Return GetRowValue(Of Boolean)("AllowDeleteScanId", False)
        End Get
        Set(ByVal value As Boolean)
            SetRowValue(Of Boolean)("AllowDeleteScanId", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: NoReplaceTimelimitLow. Keeps the object number at the place for double scan from time <caption=Nur Inhalt leeren von> <fielduse=hidden> <prompt=SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit von> <sort=16>
    ''' </summary>
    ''' <value>The NoReplaceTimelimitLow of this Item.</value>
    ''' <returns>A Integer structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Nur Inhalt leeren von")>
    <System.ComponentModel.Description("Feld: NoReplaceTimelimitLow. Keeps the object number at the place for double scan from time <caption=Nur Inhalt leeren von> <fielduse=hidden> <prompt=SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit von> <sort=16>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Nur Inhalt leeren von", Description:="Keeps the object number at the place for double scan from time", ShortName:="Nur Inhalt leeren von", Prompt:="SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit von", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="NoReplaceTimelimitLow", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property NoReplaceTimelimitLow() As Integer
        Get
            ' The lower bound of the double-scan window falls back to 0. Nothing in this class
            ' keeps it at or below NoReplaceTimelimitHigh.
            Return GetRowValue(Of Integer)("NoReplaceTimelimitLow", 0)
        End Get
        Set(ByVal value As Integer)
            SetRowValue(Of Integer)("NoReplaceTimelimitLow", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: NoReplaceTimelimitHigh. Keeps the object number at the place for double scan to time <caption=Nur Inhalt leeren bis> <fielduse=hidden> <prompt=SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit bis> <sort=17>
    ''' </summary>
    ''' <value>The NoReplaceTimelimitHigh of this Item.</value>
    ''' <returns>A Integer structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Nur Inhalt leeren bis")>
    <System.ComponentModel.Description("Feld: NoReplaceTimelimitHigh. Keeps the object number at the place for double scan to time <caption=Nur Inhalt leeren bis> <fielduse=hidden> <prompt=SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit bis> <sort=17>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Nur Inhalt leeren bis", Description:="Keeps the object number at the place for double scan to time", ShortName:="Nur Inhalt leeren bis", Prompt:="SCAN ID belassen und nur Inhalt leeren bei doppelscan Zeit bis", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="NoReplaceTimelimitHigh", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property NoReplaceTimelimitHigh() As Integer
        Get
            ' The upper bound of the double-scan window also falls back to 0. With both unset,
            ' the window is 0 to 0.
            Return GetRowValue(Of Integer)("NoReplaceTimelimitHigh", 0)
        End Get
        Set(ByVal value As Integer)
            SetRowValue(Of Integer)("NoReplaceTimelimitHigh", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: ActivateLogFile. Allow write Log File <caption=Logdatei erstellen> <fielduse=hidden> <prompt=Erstellen der Logdatei aktivieren> <sort=18>
    ''' </summary>
    ''' <value>The ActivateLogFile of this Item.</value>
    ''' <returns>A Boolean structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Logdatei erstellen")>
    <System.ComponentModel.Description("Feld: ActivateLogFile. Allow write Log File <caption=Logdatei erstellen> <fielduse=hidden> <prompt=Erstellen der Logdatei aktivieren> <sort=18>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Logdatei erstellen", Description:="Allow write Log File", ShortName:="Logdatei erstellen", Prompt:="Erstellen der Logdatei aktivieren", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <System.ComponentModel.DataAnnotations.Editable(True)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="ActivateLogFile", Usage:=Ixtelix.Data.Usage.Hidden, NoSearch:=True, NoFilter:=True)>
    Public Property ActivateLogFile() As Boolean
        Get
            ' Falls back to False, so no log file is written unless the flag is set.
            Return GetRowValue(Of Boolean)("ActivateLogFile", False)
        End Get
        Set(ByVal value As Boolean)
            SetRowValue(Of Boolean)("ActivateLogFile", value)
        End Set
    End Property

    ''' <summary>
    ''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=20>
    ''' </summary>
    ''' <value>The DateEdited of this Item.</value>
    ''' <returns>A Date structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Aenderungsdatum")>
    <System.ComponentModel.Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=20>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="DateEdited", Usage:=Ixtelix.Data.Usage.View)>
    Public ReadOnly Property DateEdited() As Date
        Get
            ' An unset edit date reads as 1 January 1900 rather than failing. Treat that value
            ' as "never edited", not as a real timestamp.
            Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    ''' <summary>
    ''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=21>
    ''' </summary>
    ''' <value>The UserEdited of this Item.</value>
    ''' <returns>A String structure.</returns>
    <Browsable(True)>
    <System.ComponentModel.DisplayName("Erfasser")>
    <System.ComponentModel.Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=21>")>
    <System.ComponentModel.DataAnnotations.Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <System.ComponentModel.DataAnnotations.Editable(False)>
    <Ixtelix.Data.EntityMemberMetadata(FieldName:="UserEdited", Usage:=Ixtelix.Data.Usage.View, MaxLength:=25)>
    Public ReadOnly Property UserEdited() As String
        Get
            ' An unset editor reads as "sys". This is a read-only audit field with no setter
            ' in this class.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

#End Region

#Region " Map Table Relations "

    ''' <summary>
    ''' Kept only as an alias. It returns the same Manager object, and new code should use
    ''' Manager directly.
    ''' </summary>
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!")>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Returns this same instance and is marked browsable, so the whole device appears as one
    ''' of its own properties.
    ''' </summary>
    <Browsable(True)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property Myself() As Device
        Get
            Return Me
        End Get
    End Property

#End Region

End Class
