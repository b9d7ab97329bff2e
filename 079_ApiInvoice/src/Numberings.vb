Imports System
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq

Imports Ixtelix.Common
Imports Ixtelix.Data
Imports Gallanix.Dal


''' <summary>
''' DOKUMENTENNUMERN
''' Tabelle: tblDocInvNumbering. <caption=DOKUMENTENNUMERN> <grid=1> <tableuse=view>
''' </summary>
<DisplayName("DOKUMENTENNUMERN")>
    <Description("Tabelle: tblDocInvNumbering. <caption=DOKUMENTENNUMERN> <grid=1> <tableuse=view>")>
    <GridEditable(True)>
    <EntityClassMetadata(TableName:="tblDocInvNumbering", DataTableName:="DocInvNumbering", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
    Public Class DocInvNumbering : Inherits DataRowObject(Of InvoiceManager)


''' <summary>
''' Gibt den Namen des Objektes zurück.
''' </summary>
Public overrides Function ToString() As string
' The list and grid text is Name, which is "" for a new row.
Return Name
End Function

''' <summary>
''' Ermöglicht es Ihnen auf Wertänderungen zu reagieren.
''' </summary>
''' <param name="propertyName">Bezeichnet den Namen der Eigenschaft die geändert wurde.</param>
Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
' A change to StartNbr resets CurrentNbr to StartNbr, so the next number counts from the
' new start. The reason is given in the German note below. Any number already recorded in
' CurrentNbr is overwritten.
Select Case propertyName
Case "StartNbr"
' im neu angelegten satz soll die anfangs nummer auch schon die schon "verbrauchte" aktuelle nummer sein
' denn das anlegen von einigen neu anzulegenden sätzen als template funktioniert nicht
' da beim nächsten anlegen von neuen daten mit template auf manuell geänderte nummernvergaben in den templates innerhalt des grids
' nur der crurrent satz überprüft wird und nicht die aktuell vorhandene grid liste
' beim anlegen mehrerer sätze, können zuvor auf jeden fall noch keine aktuellen nummernvergaben geprüft werden, denn die änderungen sind "noch" nicht gespeichert.
Me.CurrentNbr = Me.StartNbr
' EndNbr is only ever raised here, never lowered. For example, start 1000 and end
' 500 gives current 1000 and end 1000, while start 1000 and end 2000 leaves the
' end at 2000. This keeps the range valid, so Validating does not flag it after a
' start change.
If me.EndNbr < me.StartNbr Then
	Me.EndNbr = Me.StartNbr
End If
End Select
' The base notification runs after CurrentNbr and EndNbr are adjusted. Anything reacting
' to the StartNbr change therefore sees the updated values.
MyBase.OnPropertyChanged(propertyName)
End Sub

'''<inheritdoc/>
Protected Overrides Function Validating() As Boolean
' The result starts as True and is not changed below.
Dim result As Boolean = True


' An EndNbr equal to StartNbr passes, so a range can hold a single number. Only a
' strictly smaller EndNbr puts an error on the EndNbr column. That error is
' reported through SetColumnError, not through the returned result.
If me.EndNbr < me.StartNbr Then
	SetColumnError("RNG-End muss grösser als RNG-Start", "EndNbr")
End If

Return result
End Function

''' <inheritdoc/>
Protected Overrides Function DeleteReferenceData() As Boolean
' A numbering range has no reference data to remove, so this does nothing and returns
' True.
Return True
End Function

''' <inheritdoc/>
Protected Overrides Function SaveReferenceData() As Boolean
' There is no reference data to store alongside the row, so this does nothing and returns
' True.
Return True
End Function

#Region "Relations"

''' <summary>
''' Beinhaltet die Verknüpfung auf die Fakturen / Dokumente Parameter.
''' </summary>
''' <returns>DocParams</returns>
    <DisplayName("Fakturen / Dokumente Parameter")>    
<Browsable(False)>	
Public ReadOnly Property DocParams() As DocParams 
Get
            ' DocParams is created on first access with this object as its owner and stored as
            ' a relation. Later reads return the stored instance instead of building a new
            ' one.
            If GetRelObject(Of DocParams)("DocParams") Is Nothing Then
                SetRelObject("DocParams", New DocParams(Manager,Me))
            End If

            ' This reads the relation again, so it returns whatever instance is stored under
            ' "DocParams".
            Return GetRelObject(Of DocParams)("DocParams")
End Get
End Property


#End Region

#Region "Properties"

''' <summary>
''' Key
''' Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>
''' </summary>
''' <returns>System.Guid</returns>
<DisplayName("Key")>
<Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
<Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
<EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
<Editable(true)>
<Browsable(false)>	
Public ReadOnly Property Key() As Guid
Get
Return GetRowValue(Of Guid)("Key")
End Get
End Property

''' <summary>
''' Name
''' Feld: Name. <fielduse=view> <prompt=Name des Nummernkreises> <sort=2>
''' </summary>
''' <returns>System.String</returns>
<DisplayName("Name")>
<Description("Feld: Name. <fielduse=view> <prompt=Name des Nummernkreises> <sort=2>")>
<Display(Prompt:="Name des Nummernkreises", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="Name", Usage:=Usage.View, MaxLength:=50)>		
<Editable(false)>
<Browsable(true)>
Public Property Name() As String
Get
Return GetRowValue(Of String)("Name")
End Get
Set(value As String)
SetRowValue(Of String)("Name",value)
End Set
End Property

''' <summary>
''' Nummerntyp
''' Feld: DocOrInv. 1 = Doc number, 2 = Inv Number 3 = Accounting number <caption=Nummerntyp> <fielduse=view> <prompt=Nr.-Kreis für Dokument oder Rechnung> <sort=3>
''' </summary>
''' <returns>DocOrInvNbr</returns>
<DisplayName("Nummerntyp")>
<Description("Feld: DocOrInv. 1 = Doc number, 2 = Inv Number 3 = Accounting number <caption=Nummerntyp> <fielduse=view> <prompt=Nr.-Kreis für Dokument oder Rechnung> <sort=3>")>
<Display(Name:="Nummerntyp", Description:="1 = Doc number, 2 = Inv Number 3 = Accounting number", ShortName:="Nummerntyp", Prompt:="Nr.-Kreis für Dokument oder Rechnung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="DocOrInv", Usage:=Usage.View)>		
<Editable(false)>
<Browsable(true)>
Public Property DocOrInv() As DocOrInvNbr
Get
' DocNbr is passed as the default for DocOrInv. A row without a stored type then
' reads as a document number range.
Return GetRowValue(Of DocOrInvNbr)("DocOrInv", DocOrInvNbr.DocNbr)
End Get
Set(value As DocOrInvNbr)
SetRowValue(Of DocOrInvNbr)("DocOrInv",value)
End Set
End Property

''' <summary>
''' Erste Dok-Inv-Blg-Nummer
''' Feld: StartNbr. <caption=Erste Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Erste zu verwendende Dok-Inv.-Blg-Nummer> <sort=4>
''' </summary>
''' <returns>System.Int32</returns>
<DisplayName("Erste Dok-Inv-Blg-Nummer")>
<Description("Feld: StartNbr. <caption=Erste Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Erste zu verwendende Dok-Inv.-Blg-Nummer> <sort=4>")>
<Display(Name:="Erste Dok-Inv-Blg-Nummer", ShortName:="Erste Dok-Inv-Blg-Nummer", Prompt:="Erste zu verwendende Dok-Inv.-Blg-Nummer", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="StartNbr", Usage:=Usage.View)>		
<Editable(false)>
<Browsable(true)>
Public Property StartNbr() As Integer
Get
' StartNbr reads as 0 when the row gives no value. The same default applies to
' EndNbr and CurrentNbr.
Return GetRowValue(Of Integer)("StartNbr",0)
End Get
Set(value As Integer)
SetRowValue(Of Integer)("StartNbr",value)
End Set
End Property

''' <summary>
''' Letzte Dok-Inv-Blg-Nummer
''' Feld: EndNbr. <caption=Letzte Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Letzte zu verwendende Dok-Inv.-Blg-Nummer> <sort=5>
''' </summary>
''' <returns>System.Int32</returns>
<DisplayName("Letzte Dok-Inv-Blg-Nummer")>
<Description("Feld: EndNbr. <caption=Letzte Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Letzte zu verwendende Dok-Inv.-Blg-Nummer> <sort=5>")>
<Display(Name:="Letzte Dok-Inv-Blg-Nummer", ShortName:="Letzte Dok-Inv-Blg-Nummer", Prompt:="Letzte zu verwendende Dok-Inv.-Blg-Nummer", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="EndNbr", Usage:=Usage.View)>		
<Editable(false)>
<Browsable(true)>
Public Property EndNbr() As Integer
Get
Return GetRowValue(Of Integer)("EndNbr",0)
End Get
Set(value As Integer)
SetRowValue(Of Integer)("EndNbr",value)
End Set
End Property

''' <summary>
''' Aktuelle Dok-Inv-Blg-Nummer
''' Feld: CurrentNbr. <caption=Aktuelle Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Zuletzt verwendet Doc-Inv-Blg-nummer> <sort=6>
''' </summary>
''' <returns>System.Int32</returns>
<DisplayName("Aktuelle Dok-Inv-Blg-Nummer")>
<Description("Feld: CurrentNbr. <caption=Aktuelle Dok-Inv-Blg-Nummer> <fielduse=view> <prompt=Zuletzt verwendet Doc-Inv-Blg-nummer> <sort=6>")>
<Display(Name:="Aktuelle Dok-Inv-Blg-Nummer", ShortName:="Aktuelle Dok-Inv-Blg-Nummer", Prompt:="Zuletzt verwendet Doc-Inv-Blg-nummer", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="CurrentNbr", Usage:=Usage.View)>		
<Editable(false)>
<Browsable(true)>
Public Property CurrentNbr() As Integer
Get
' CurrentNbr holds the last number used, not the next one to issue, as the prompt
' text states.
Return GetRowValue(Of Integer)("CurrentNbr",0)
End Get
Set(value As Integer)
SetRowValue(Of Integer)("CurrentNbr",value)
End Set
End Property

''' <summary>
''' Bemerkungen
''' Feld: Comment. Note to the Doc-Inv-Number <caption=Bemerkungen> <fielduse=view> <prompt=Bemerkungen zum Doc-Inv-Number> <sort=7>
''' </summary>
''' <returns>System.String</returns>
<DisplayName("Bemerkungen")>
<Description("Feld: Comment. Note to the Doc-Inv-Number <caption=Bemerkungen> <fielduse=view> <prompt=Bemerkungen zum Doc-Inv-Number> <sort=7>")>
<Display(Name:="Bemerkungen", Description:="Note to the Doc-Inv-Number", ShortName:="Bemerkungen", Prompt:="Bemerkungen zum Doc-Inv-Number", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
<EntityMemberMetadata(FieldName:="Comment", Usage:=Usage.View, MaxLength:=2500)>		
<Editable(false)>
<Browsable(true)>
Public Property Comment() As String
Get
Return GetRowValue(Of String)("Comment")
End Get
Set(value As String)
SetRowValue(Of String)("Comment",value)
End Set
End Property

''' <summary>
''' Aenderungsdatum
''' Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=9>
''' </summary>
''' <returns>System.Nullable<DateTime></returns>
<DisplayName("Aenderungsdatum")>
<Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <nosearch> <nofilter> <format=g> <sort=9>")>
<Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=False)>
<EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View, Format:="g", NoSearch:=True, NoFilter:=True)>
<Editable(false)>		
<Browsable(true)>
Public ReadOnly Property DateEdited() As Nullable(Of DateTime)
Get
Return GetRowValue(Of Nullable(Of DateTime))("DateEdited")
End Get
End Property

''' <summary>
''' Erfasser
''' Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=10>
''' </summary>
''' <returns>System.String</returns>
<DisplayName("Erfasser")>
<Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <nosearch> <nofilter> <sort=10>")>
<Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=False)>
<EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25, NoSearch:=True, NoFilter:=True)>
<Editable(false)>	
<Browsable(true)>
Public ReadOnly Property UserEdited() As string
Get
' "sys" is passed as the default user name for rows without an editor.
Return GetRowValue(Of string)("UserEdited","sys")
End Get
End Property


#End Region


#Region "Compatibility Properties"

''' <summary>
''' Gibt Zugriff auf den <see cref="InvoiceManager"/> welcher dem Objekt zu Grunde liegt.
''' </summary>
''' <value>Eine Instanz des <see cref="InvoiceManager"/> Objektes, welcher aktuell für diese Objekt gültig ist.</value>
''' <remarks>Bitte verwenden Sie ab sofort das Property <b>Manager</b>!</remarks>
<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" &vbCrLf & "Please use the ""Manager"" property from now on!")>   
<Browsable(false)>   
<[ReadOnly](True)>
Public ReadOnly Property InvoiceManager As InvoiceManager
Get
Return Manager
End Get
End Property

''' <summary>
''' Gibt Zugriff auf dieses Objekt.
''' </summary>
''' <remarks>Ermöglicht es Ihnen auf das aktuelle Objekt zuzugreifen, falls dieses als generisches Objekt übergeben wird.</remarks>  
<Browsable(True)>
<[ReadOnly](True)>
Public ReadOnly Property Myself As DocInvNumbering
Get
' Myself returns this same instance, so a caller holding a generic object can get
' the typed row.
Return Me
End Get
End Property

#End Region
End Class


''' <summary>
''' DOKUMENTENNUMERN
''' Tabelle: tblDocInvNumbering. <caption=DOKUMENTENNUMERN> <grid=1> <tableuse=view>
''' </summary>
<DisplayName("DOKUMENTENNUMERN")>
<Description("Tabelle: tblDocInvNumbering. <caption=DOKUMENTENNUMERN> <grid=1> <tableuse=view>")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblDocInvNumbering", DataTableName:="DocInvNumbering", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocInvNumberings
Inherits Gallanix.Dal.Table(Of DocInvNumbering, InvoiceManager)


#Region "Compatibility Properties"

''' <summary>
''' Gibt Zugriff auf den <see cref="InvoiceManager"/> welcher dem Objekt zu Grunde liegt.
''' </summary>
''' <value>Eine Instanz des <see cref="InvoiceManager"/> Objektes, welcher aktuell für diese Objekt gültig ist.</value>
''' <remarks>Bitte verwenden Sie ab sofort das Property <b>Manager</b>!</remarks>
<Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" &vbCrLf & "Please use the ""Manager"" property from now on!")>   
<Browsable(false)>   
<[ReadOnly](True)>
Public ReadOnly Property InvoiceManager As InvoiceManager
Get
Return Manager
End Get
End Property

#End Region

#Region "Constructors"	


Friend Sub New(ByVal manager As InvoiceManager)
MyBase.New(manager)
End Sub

''' <summary>
''' noLoadData is passed to the base unchanged, so the list can be built without loading rows.
''' </summary>
Friend Sub New(ByVal manager As InvoiceManager, ByVal noLoadData As Boolean)
MyBase.New(manager, noLoadData)
End Sub

Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String, ByVal sort As String)
' Nothing is passed for the list source, so rows come from the filter expression and sort.
MyBase.New(manager, Nothing, filterExpression, sort)    
End Sub

Friend Sub New(ByVal manager As InvoiceManager, ByVal filterExpression As String)
	' This is the same as the filter-and-sort constructor, with an empty sort string.
	MyBase.New(manager, Nothing, filterExpression, "")  
End Sub

Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocInvNumbering)), ByVal sort As String, ByVal sourceList As DocInvNumberings)
MyBase.New(manager, getList, sort, sourceList)
End Sub

Friend Sub New(ByVal manager As InvoiceManager, ByVal getList As Func(Of IEnumerable(Of DocInvNumbering)), sourceList As DocInvNumberings)
' This is the same as the constructor above, with an empty sort string.
MyBase.New(manager, getList, String.Empty, sourceList)		
End Sub

#End Region	


#Region "Methods"	

''' <summary>
''' Sucht das Partnerobjekt anhand des übergebnene Primärschlüssels.
''' </summary>
''' <param name="key">Bezeichnet den gewünschten Suchschlüssel.</param>
''' <returns>Gibt das gefundene Objekt oder NULL zurück.</returns>
Public Function ItemByPk(ByVal key As System.Guid) As DocInvNumbering
		' Count <= 0 returns Nothing without running the query. Object.Equals compares the two
		' Guid values, not references. If several rows share a key, the first in list order is
		' returned, and Nothing is returned when none match.
		Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault())
End Function

    #End Region

End Class
