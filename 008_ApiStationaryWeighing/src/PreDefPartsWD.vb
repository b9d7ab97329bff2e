' Holds one predefined part of a weighing device's parts list, with an optional group name, group
' picture and sort number. Columns are read and written through GetRowValue and SetRowValue. The
' device and part are resolved on first access, and Part2 keeps a separately typed part in a
' private field. Property-change hooks tie the fields together. OnPropertyChanging records the old
' SortNbr so that OnPropertyChanged can give both the new and the old number to the manager's
' PreDefPartsWDs.RefreshSortNbrs. A PartKey change drops the cached Part2, and a PartGrpName
' change copies the picture from another row with the same group name.
Imports Ixtelix.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Api.CashDesk
Imports Api.Address

''' <summary>
''' Waage-Artikel zuordnung
''' </summary>
<DisplayName("Waage-Artikel zuordnung")>
<Description("Tabelle: tblPreDefPartsWD. Table for definition of predefined parts used at the parts tab in the weighing device screen" & vbTab & " If groupnig name is used the the records should be shown below this group name... all without a groupname at the beginning.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblPreDefPartsWD", DataTableName:="PreDefPartsWD", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class PreDefPartsWD
    Inherits DataRowObject(Of StationaryWeighingManager)

#Region "Properties"

    ''' <summary>
    ''' Primary key of the row. It has no setter here, so it is only read from the row data.
    ''' </summary>
    <DisplayName("Key")>
    <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)>
    <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            Return GetRowValue(Of Guid)("Key")
        End Get
    End Property


    ''' <summary>
    ''' Raw foreign key to tblWeighingDevice. The WeighingDevice property exposes the resolved
    ''' object.
    ''' </summary>
    <DisplayName("Kasse")>
    <Description("Feld: WeighingDeviceKey. Key to parts table <caption=Kasse> <fielduse=hidden> <prompt=Für Kasse> <sort=2>")>
    <Display(Name:="Kasse", Description:="Key to parts table", ShortName:="Kasse", Prompt:="Für Kasse", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property WeighingDeviceKey As Guid
        Get
            Return GetRowValue(Of Guid)("WeighingDeviceKey")
        End Get
        Set(value As Guid)
            ' Ties the column to the related object named "WeighingDevice".
            SetRowValue(Of Guid)("WeighingDeviceKey", value, "WeighingDevice")
        End Set
    End Property

    ''' <summary>
    ''' Related weighing device, looked up by WeighingDeviceKey on first access and kept as the
    ''' related object.
    ''' </summary>
    <DisplayName("Kasse")>
    <Description("Feld: WeighingDeviceKey. Key to parts table <caption=Kasse> <fielduse=hidden> <prompt=Für Kasse> <sort=2>")>
    <Display(Name:="Kasse", Description:="Key to parts table", ShortName:="Kasse", Prompt:="Für Kasse", Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="WeighingDeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblWeighingDevice", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property WeighingDevice As WeighingDevice
        Get
            ' Looks up only while no related object is stored. A Nothing result leads to a new
            ' lookup on the next access.
            If GetRelObject(Of WeighingDevice)("WeighingDevice") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                SetRelObject("WeighingDevice", Manager.WeighingDevices.FindItem("Key", WeighingDeviceKey))
            End If
            Return GetRelObject(Of WeighingDevice)("WeighingDevice")
        End Get
    End Property

    ''' <summary>
    ''' Raw foreign key to tblParts. Part and Part2 both resolve it.
    ''' </summary>
    <DisplayName("Artikelkey")>
    <Description("Feld: PartKey. Key to parts table <caption=Artikelkey> <fielduse=hidden> <prompt=Key des Artikels> <sort=3>")>
    <Display(Name:="Artikelkey", Description:="Key to parts table", ShortName:="Artikelkey", Prompt:="Key des Artikels", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
    <Editable(False)>
    <Browsable(False)>
    Public Property PartKey As Guid
        Get
            Return GetRowValue(Of Guid)("PartKey")
        End Get
        Set(value As Guid)
            ' Ties the column to the related object named "Part". OnPropertyChanged also clears
            ' the cache behind Part2.
            SetRowValue(Of Guid)("PartKey", value, "Part")
        End Set
    End Property

    ''' <summary>
    ''' Related part as a plain DataRowObject, found through FindItem on the application's parts
    ''' manager.
    ''' </summary>
    <DisplayName("Artikelkey")>
    <Description("Feld: PartKey. Key to parts table <caption=Artikelkey> <fielduse=hidden> <prompt=Key des Artikels> <sort=3>")>
    <Display(Name:="Artikelkey", Description:="Key to parts table", ShortName:="Artikelkey", Prompt:="Key des Artikels", Order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property Part As DataRowObject
        Get
            ' Each missing link in the chain (manager, application, parts manager) returns Nothing
            ' without caching.
            If GetRelObject(Of DataRowObject)("Part") Is Nothing Then
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.PartsManager Is Nothing Then Return Nothing
                SetRelObject("Part", Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
            End If
            Return GetRelObject(Of DataRowObject)("Part")
        End Get
    End Property

    ''' <summary>
    ''' Group name, at most 50 characters in the metadata. When it changes, OnPropertyChanged copies
    ''' the group picture from another row.
    ''' </summary>
    <DisplayName("Gruppierungsname")>
    <Description("Feld: PartGrpName. Groupname <caption=Gruppierungsname> <fielduse=edit> <prompt=Eindeutiger Gruppenname> <sort=4>")>
    <Display(Name:="Gruppierungsname", Description:="Groupname", ShortName:="Gruppierungsname", Prompt:="Eindeutiger Gruppenname", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PartGrpName", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)>
    <Browsable(True)>
    Public Property PartGrpName As String
        Get
            Return GetRowValue(Of String)("PartGrpName")
        End Get
        Set(value As String)
            SetRowValue(Of String)("PartGrpName", value)
        End Set
    End Property

    ''' <summary>
    ''' Group picture as raw bytes. It can be overwritten by GetPartGrpPic when the group name
    ''' changes.
    ''' </summary>
    <DisplayName("Gruppierungsbild")>
    <Description("Feld: PartGrpPic. Picture for grouping <caption=Gruppierungsbild> <fielduse=edit> <prompt=Bild für Gruppeirung> <sort=5>")>
    <Display(Name:="Gruppierungsbild", Description:="Picture for grouping", ShortName:="Gruppierungsbild", Prompt:="Bild für Gruppeirung", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PartGrpPic", Usage:=Usage.Edit, MaxLength:=-1)>
    <Editable(True)>
    <Browsable(True)>
    Public Property PartGrpPic As Byte()
        Get
            Return GetRowValue(Of Byte())("PartGrpPic")
        End Get
        Set(value As Byte())
            SetRowValue(Of Byte())("PartGrpPic", value)
        End Set
    End Property

    ''' <summary>
    ''' Position in the list. Changes go to RefreshSortNbrs together with the previous value.
    ''' </summary>
    <DisplayName("Sortierungsnummer")>
    <Description("Feld: SortNbr. sortnumber <caption=Sortierungsnummer> <fielduse=edit> <promptnummer für sortierung=> <sort=6>")>
    <Display(Name:="Sortierungsnummer", Description:="sortnumber", ShortName:="Sortierungsnummer", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SortNbr", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public Property SortNbr As Integer
        Get
            ' Passes 0 as the default value to GetRowValue.
            Return GetRowValue(Of Integer)("SortNbr", 0)
        End Get
        Set(value As Integer)
            SetRowValue(Of Integer)("SortNbr", value)
        End Set
    End Property

    <DisplayName("Speicherungsdatum")>
    <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=8>")>
    <Display(Name:="Speicherungsdatum", Description:="Date saved", ShortName:="Speicherungsdatum", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property DateEdited As DateTime
        Get
            ' Passes midnight on 1 January 1900 as the default value to GetRowValue.
            Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1, 0, 0, 0))
        End Get
    End Property

    <DisplayName("Benutzer")>
    <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=9>")>
    <Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
    <Editable(True)>
    <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Passes "sys" as the default value to GetRowValue.
            Return GetRowValue(Of String)("UserEdited", "sys")
        End Get
    End Property

    ''' <summary>
    ''' Old alias that returns the same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf _
            & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property StationaryWeighingManager As StationaryWeighingManager
        Get
            Return Manager
        End Get
    End Property

#End Region

#Region "Additional Properties"

    ''' <summary>
    ''' SortNbr as it was just before the current change. OnPropertyChanging writes it and
    ''' OnPropertyChanged reads it.
    ''' </summary>
    Private _oldSortNbr As Integer
    ''' <summary>
    ''' Selection flag kept only in this object, outside the row data.
    ''' </summary>
    Private _isSelected As Boolean
    ''' <summary>
    ''' Cache for Part2. It is cleared when PartKey changes.
    ''' </summary>
    Private _part2 As Api.Parts.Part

#End Region


#Region "Constructor"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the instance itself as a property.
    ''' </summary>
    <Browsable(True)>
    <[ReadOnly](True)>
    Public ReadOnly Property Myself As PreDefPartsWD
        Get
            Return Me
        End Get
    End Property

    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            ' Raises the notification only on an actual change. It calls the base method directly,
            ' so the override's cases are skipped.
            If Not _isSelected = value Then
                _isSelected = value
                MyBase.OnPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Typed part for this row, found with Parts.Find by PartKey. ToString uses it.
    ''' </summary>
    Public ReadOnly Property Part2 As Api.Parts.Part
        Get
            If _part2 Is Nothing Then
                ' The lookup result is kept in _part2 and repeated only while that field is
                ' Nothing. A change of PartKey resets it, so the next access looks up the new key.
                If Manager Is Nothing Then Return Nothing
                If Manager.Application Is Nothing Then Return Nothing
                If Manager.Application.PartsManager Is Nothing Then Return Nothing
                _part2 = Manager.Application.PartsManager.Parts.Find(PartKey)
            End If
            Return _part2
        End Get
    End Property

    ''' <summary>
    ''' Reacts to a changed property before passing the notification on, and relies on Manager being
    ''' set for the SortNbr and PartGrpName cases. Example: SortNbr goes from 3 to 5.
    ''' OnPropertyChanging has stored 3, so RefreshSortNbrs receives (Me, 5, 3).
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case NameOf(SortNbr)
                Manager.PreDefPartsWDs.RefreshSortNbrs(Me, SortNbr, _oldSortNbr)
            Case NameOf(PartKey)
                ' Forces Part2 to look up the new key on its next access.
                _part2 = Nothing
            Case NameOf(PartGrpName)
                ' Copies the group picture from another row with the same group name. The copy is
                ' made before listeners hear of the name change.
                GetPartGrpPic(Me)
        End Select
        ' The base notification runs after the cases above, so listeners see the refreshed sort
        ' numbers, the cleared cache and the copied picture.
        MyBase.OnPropertyChanged(propertyName)
    End Sub

    ''' <summary>
    ''' Runs before the value changes and keeps the current SortNbr for the matching
    ''' OnPropertyChanged call.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(propertyName As String)
        Select Case propertyName
            Case NameOf(SortNbr)
                _oldSortNbr = SortNbr
        End Select
        MyBase.OnPropertyChanging(propertyName)
    End Sub

    ''' <summary>
    ''' Searches all rows in the manager's PreDefPartsWDs, with no filter on device, for the first
    ''' other row (different Key) with an equal group name. If one is found, its picture is assigned
    ''' to the given row; if none is found, the picture stays as it is.
    ''' </summary>
    Private Sub GetPartGrpPic(preDefPartsWD As PreDefPartsWD)
        ' Object Equals treats two Nothing names as equal. Clearing the group name therefore
        ' copies the picture of another row that has no group name.
        Dim preDefPartsWDItem = Manager.PreDefPartsWDs.Where(
            Function(itm) _
                Equals(itm.PartGrpName, preDefPartsWD.PartGrpName) AndAlso
                itm.Key <> preDefPartsWD.Key).FirstOrDefault()
        If Not preDefPartsWDItem Is Nothing Then
            preDefPartsWD.PartGrpPic = preDefPartsWDItem.PartGrpPic
        End If
    End Sub

    ''' <summary>
    ''' Shows the part's text, or an empty string when Part2 cannot be resolved, so the result is
    ''' never Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Part2 IsNot Nothing Then
            Return Part2.ToString
        Else
            Return ""
        End If
    End Function
#End Region

#Region "Methods - IValidator"
    ''' <summary>
    ''' Accepts every row unconditionally.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function
#End Region

#Region "Methods - ISavable"
    ''' <summary>
    ''' There is no dependent data to delete, so the method reports success.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' There is no dependent data to save, so the method reports success.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function
#End Region

End Class
