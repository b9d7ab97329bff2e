' Maps one row of tblPreDefParts, which links a cash device to a predefined part with an optional
' group name, group picture and sort number. Column values pass through GetRowValue and
' SetRowValue. The related CashDevice and Part objects are looked up on first access through the
' Manager's collections and then cached with SetRelObject. The change hooks pair up:
' OnPropertyChanging records the old SortNbr so that OnPropertyChanged can hand both numbers to
' RefreshSortNbrs. A change to PartGrpName copies the picture from another row in the same group.
' Validating requires a positive sort number and a chosen part.
Imports System.ComponentModel
Imports Api.Parts
Imports Ixtelix.Data
Imports Api.Common
Imports ADS = System.ComponentModel.DataAnnotations

<DisplayName("Kassen-Artikel zuordnung")> _
<Description("Tabelle: tblPreDefParts. Table for definition of predefined parts used at the parts tab in the cash device screen" & vbTab & " If groupnig name is used the the records should be shown below this group name... all without a groupname at the beginning.")>
<GridEditable(False)> _
<EntityClassMetadata(TableName:="tblPreDefParts", DataTableName:="PreDefParts", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)> _
Public Class PreDefPart
	Inherits DataRowObject(Of CashDeskManager)

       ' Fields
#Region "Normal Fields..."

       <DisplayName("Key")> _
       <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")> _
       <ADS.Display(Name:="Key", ShortName:="Key", order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
       <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(False)> _
       Public ReadOnly Property Key() As Guid
           Get
               ' Primary key; it has no setter, so it is only read from the row.
               Return GetRowValue(Of Guid)("Key")
           End Get
       End Property

       <DisplayName("Kasse")> _
       <Description("Feld: CashDeviceKey. Key to parts table <caption=Kasse> <fielduse=hidden> <prompt=Für Kasse> <sort=2>")> _
       <ADS.Display(Name:="Kasse", Description:="Key to parts table", ShortName:="Kasse", Prompt:="Für Kasse", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
       <EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key")> _
       <ADS.Editable(False)> _
       <System.ComponentModel.Browsable(False)> _
       Public Property CashDeviceKey() As Guid
           Get
               Return GetRowValue(Of Guid)("CashDeviceKey")
           End Get
           Set(value As Guid)
               ' The third argument names the relation that CashDevice reads through GetRelObject,
               ' which ties this key to that cached object.
               SetRowValue(Of Guid)("CashDeviceKey", value, "CashDevice")
           End Set
       End Property

       <DisplayName("Kasse")> _
       <Description("Feld: CashDeviceKey. Key to parts table <caption=Kasse> <fielduse=hidden> <prompt=Für Kasse> <sort=2>")> _
       <ADS.Display(Name:="Kasse", Description:="Key to parts table", ShortName:="Kasse", Prompt:="Für Kasse", order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
       <EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key")> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public ReadOnly Property CashDevice() As CashDevice
           Get
               ' In this one-line form the Else belongs to the inner If. The lookup in
               ' Manager.CashDevices by Key runs only when nothing is cached and a Manager exists;
               ' without a Manager the property returns Nothing.
               If (GetRelObject(Of CashDevice)("CashDevice") Is Nothing) Then If Manager Is Nothing Then Return Nothing Else SetRelObject("CashDevice", Manager.CashDevices.FindItem("Key", CashDeviceKey))
               Return GetRelObject(Of CashDevice)("CashDevice")
           End Get
       End Property


       <DisplayName("Artikelkey")> _
       <Description("Feld: PartKey. Key to parts table <caption=Artikelkey> <fielduse=hidden> <prompt=Key des Artikels> <sort=3>")> _
       <ADS.Display(Name:="Artikelkey", Description:="Key to parts table", ShortName:="Artikelkey", Prompt:="Key des Artikels", AutoGenerateField:=False, AutoGenerateFilter:=False)> _
       <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")> _
       <ADS.Editable(False)> _
       <System.ComponentModel.Browsable(False)> _
       Public Property PartKey() As Guid
           Get
               Return GetRowValue(Of Guid)("PartKey")
           End Get
           Set(value As Guid)
               ' Like CashDeviceKey, the setter names the "Part" relation that the Part property
               ' caches.
               SetRowValue(Of Guid)("PartKey", value, "Part")
           End Set
       End Property

       <DisplayName("Artikelkey")> _
       <Description("Feld: PartKey. Key to parts table <caption=Artikelkey> <fielduse=hidden> <prompt=Key des Artikels> <sort=3>")> _
       <ADS.Display(Name:="Artikelkey", Description:="Key to parts table", ShortName:="Artikelkey", Prompt:="Key des Artikels", order:=3, AutoGenerateField:=False, AutoGenerateFilter:=False)> _
       <EntityMemberMetadata(FieldName:="PartKey", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblParts", PkFieldName:="Key")> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public ReadOnly Property Part() As DataRowObject
           Get
               ' Each link from Manager to Application to PartsManager is checked, and a missing
               ' one returns Nothing without caching anything. The result is typed as
               ' DataRowObject; Part2 gives the typed view.
               If (GetRelObject(Of DataRowObject)("Part") Is Nothing) Then If Manager Is Nothing OrElse Manager.Application Is Nothing OrElse Manager.Application.PartsManager Is Nothing Then Return Nothing Else SetRelObject("Part", Manager.Application.PartsManager.Parts.FindItem("Key", PartKey))
               Return GetRelObject(Of DataRowObject)("Part")
           End Get
       End Property

       <DisplayName("Gruppierungsname")> _
       <Description("Feld: PartGrpName. Groupname <caption=Gruppierungsname> <fielduse=edit> <prompt=Eindeutiger Gruppenname> <sort=4>")> _
       <ADS.Display(Name:="Gruppierungsname", Description:="Groupname", ShortName:="Gruppierungsname", Prompt:="Eindeutiger Gruppenname", order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
       <EntityMemberMetadata(FieldName:="PartGrpName", Usage:=Usage.Edit, MaxLength:=50)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public Property PartGrpName() As String
           Get
               Return GetRowValue(Of String)("PartGrpName")
           End Get
           Set(value As String)
               ' OnPropertyChanged reacts to "PartGrpName" by copying the group picture from
               ' another row with the same name.
               SetRowValue(Of String)("PartGrpName", value)
           End Set
       End Property

       <DisplayName("Gruppierungsbild")> _
       <Description("Feld: PartGrpPic. Picture for grouping <caption=Gruppierungsbild> <fielduse=edit> <prompt=Bild für Gruppeirung> <sort=5>")> _
       <ADS.Display(Name:="Gruppierungsbild", Description:="Picture for grouping", ShortName:="Gruppierungsbild", Prompt:="Bild für Gruppeirung", order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
       <EntityMemberMetadata(FieldName:="PartGrpPic", Usage:=Usage.Edit, MaxLength:=-1)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public Property PartGrpPic() As Byte()
           Get
               Return GetRowValue(Of Byte())("PartGrpPic")
           End Get
           Set(value As Byte())
               SetRowValue(Of Byte())("PartGrpPic", value)
           End Set
       End Property

       ''' <summary>
       ''' Holds SortNbr as it was just before a change, so the renumbering in OnPropertyChanged
       ''' knows the previous position.
       ''' </summary>
       Private _oldSortNbr As Integer
       <DisplayName("Sortierungsnummer")> _
       <Description("Feld: SortNbr. sortnumber <caption=Sortierungsnummer> <fielduse=edit> <promptnummer für sortierung=> <sort=6>")> _
       <ADS.Display(Name:="Sortierungsnummer", Description:="sortnumber", ShortName:="Sortierungsnummer", order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
       <EntityMemberMetadata(FieldName:="SortNbr", Usage:=Usage.Edit)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public Property SortNbr() As Integer
           Get
               ' An empty column reads as 0, which Validating rejects.
               Return GetRowValue(Of Integer)("SortNbr", 0)
           End Get
           Set(value As Integer)
               SetRowValue(Of Integer)("SortNbr", value)
           End Set
       End Property

       <DisplayName("Speicherungsdatum")> _
       <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=8>")> _
       <ADS.Display(Name:="Speicherungsdatum", Description:="Date saved", ShortName:="Speicherungsdatum", order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
       <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public ReadOnly Property DateEdited() As Date
           Get
               ' An unset save date reads as 1 January 1900.
               Return GetRowValue(Of Date)("DateEdited", #1/1/1900#)
           End Get
       End Property

       <DisplayName("Benutzer")> _
       <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=9>")> _
       <ADS.Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)> _
       <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)> _
       <ADS.Editable(True)> _
       <System.ComponentModel.Browsable(True)> _
       Public ReadOnly Property UserEdited() As String
           Get
               ' An unset editor name reads as "sys".
               Return GetRowValue(Of String)("UserEdited", "sys")
           End Get
       End Property

#End Region

       ' Relations

#Region "Normal Relations..."

       <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)> _
       <System.ComponentModel.Browsable(False)> _
       <System.ComponentModel.ReadOnly(True)> _
       Public ReadOnly Property CashDeskManager() As CashDeskManager
           Get
               ' Alias kept only so older callers compile; it returns the same Manager instance.
               Return Manager
           End Get
       End Property

#End Region

       <System.ComponentModel.Browsable(True)> _
       <System.ComponentModel.ReadOnly(True)> _
       Public ReadOnly Property Myself() As PreDefPart
           Get
               ' Exposes the row object itself as a bindable property.
               Return Me
           End Get
       End Property

       Public ReadOnly Property Part2() As Part
           Get
               ' Nothing when Part is unresolved or is not a Part.
               Return TryCast(Part, Part)
           End Get
       End Property

       Private _isSelected As Boolean
       Public Property IsSelected As Boolean
           Get
               ' Selection lives only on this object and is never written to the row.
               Return _isSelected
           End Get
           Set
               ' The notification is raised only on a real change, which avoids redundant UI
               ' updates.
               If _isSelected <> value Then
                   _isSelected = value
                   OnPropertyChanged("IsSelected")
               End If
           End Set
       End Property

       Public Overrides Function ToString() As String
           ' The display text comes from the linked part; an unresolved part gives an empty
           ' string.
           If Part IsNot Nothing Then Return Part.ToString
           Return ""
       End Function

#Region "Validating and Deleting"

       Protected Overrides Function Validating() As Boolean
           ' Every check runs even after one fails, so each bad column gets its own error.
           Dim success As Boolean = True

           ' INFO: Template für neue Abfragen

           If SortNbr < 1 Then
               ' The sort number must be at least 1; the default of 0 fails here.
               SetColumnError(GlobalStrings.ErrorSortNbrIsTooSmall, "SortNbr")
               success = False
           End If
           ' Guid.Empty means no part has been selected yet.
           If PartKey = Guid.Empty Then
               SetColumnError(CashDeskStrings.ErrorMustSelectPart, "PartKey")
               success = False
           End If

           Return success
       End Function

       Protected Overrides Sub OnPropertyChanging(propertyName As String)
           Select Case propertyName
               Case "SortNbr"
                   ' Captured before the base call and before the new value lands, so _oldSortNbr
                   ' holds the previous number.
                   _oldSortNbr = SortNbr
           End Select
           MyBase.OnPropertyChanging(propertyName)
       End Sub

       Protected Overrides Sub OnPropertyChanged(propertyName As String)
           Select Case propertyName
               Case "SortNbr"
                   ' Renumbering of the other rows happens before the base notification goes out,
                   ' using the new and the old number.
                   Manager.PreDefParts.RefreshSortNbrs(Me, SortNbr, _oldSortNbr)
               Case "PartGrpName"
                   ' Copies the group picture as soon as the group name changes.
                   GetPartGrpPic(Me)
           End Select
           MyBase.OnPropertyChanged(propertyName)
       End Sub

	Private Sub GetPartGrpPic(preDefPart As PreDefPart)
		' Looks for the first other row whose group name equals this row's name. Shared Equals
		' treats two Nothing names as equal, so rows without a group also match each other. Key is
		' compared so the row being edited is never its own source.
		Dim itmAlreadyExisting As PreDefPart = Manager.PreDefParts.
			Where(Function(itm As PreDefPart) ' Must check the record of the same value also if we are currently changing the same record!
					  Return Equals(itm.PartGrpName, preDefPart.PartGrpName) AndAlso itm.Key <> preDefPart.Key
				  End Function).FirstOrDefault

		' When no other row shares the name, the current picture stays as it is.
		If itmAlreadyExisting Is Nothing Then Exit Sub
		' The copy goes through the PartGrpPic setter, so it is written to the row like any user
		' edit.
		preDefPart.PartGrpPic = itmAlreadyExisting.PartGrpPic
	End Sub

       Protected Overrides Function DeleteReferenceData() As Boolean
           ' Reports success without touching any related data.
           Return True
       End Function

       Protected Overrides Function SaveReferenceData() As Boolean
           ' Reports success without saving any related data.
           Return True
       End Function

#End Region

   End Class
