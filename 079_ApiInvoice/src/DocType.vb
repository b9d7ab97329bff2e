' Maps one row of tblDocType, a document type with its names, print setup and e-mail texts, onto
' typed properties that read and write the row through GetRowValue and SetRowValue of the
' DataRowObject base, with the InvoiceManager reached through Manager. Child collections and
' printer definitions are created or looked up on first read and then held through SetRelObject. A
' change to IsDefaultType runs in two steps: OnPropertyChanging remembers the current default row,
' then OnPropertyChanged hands a key to DocTypes.OnlyOneDefaultParam, while a flag shared by all
' instances stops the nested changes from starting the same call again. EndEdit runs the
' collection's default check before the base commits the edit.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix

''' <summary>
''' Type of documents like invoice, quote, etc. including page and printer controlling
''' </summary>
<DisplayName("Dokumententypen")> <Description("Tabelle: tblDocType. Type of documents like invoice, quote, etc. including page and printer controlling")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocType", DataTableName:="DocType", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DocType
    Inherits DataRowObject(Of InvoiceManager)

    ''' <summary>
    ''' keeps the old default doc type
    ''' </summary>
    Private oldDefaultType As DocType
    ''' <summary>
    ''' check if set IsDefaultType is in progress (prevent cukle: setDefault -> OnlyOneDefaultParam -> setDefault...)
    ''' </summary>
    Private Shared checkDefaultParamInProgress As Boolean

    ''' <summary>
    ''' returns the name of the document type
    ''' </summary>
    ''' <returns>name of type</returns>
    Public Overrides Function ToString() As String
        ' Returns the German name regardless of any language setting, so lists and combo boxes
        ' that use ToString show DocNameD. It is "" when the column is unset.
        Return DocNameD
    End Function

    ''' <summary>
    ''' Returns the localized short name for a language code. Each of the four languages is accepted
    ''' in its one-letter and its two-letter form, so "E" and "EN" both give DocNameE.
    ''' </summary>
    Public Function GetNameByLanguage(langCode As String) As String

        ' The code is upper-cased with the invariant culture, so "fr", "Fr" and "FR" all match the
        ' same case. langCode must not be Nothing, because ToUpperInvariant is called on it
        ' directly and would throw a NullReferenceException. An empty string is fine and ends in
        ' Case Else.
        Select Case langCode.ToUpperInvariant
            ' German is listed explicitly even though Case Else returns the same column, so "D"
            ' and "DE" are documented matches and not just fallbacks.
            Case "D", "DE"
                Return Me.DocNameD
            ' French name, for "F" or "FR".
            Case "F", "FR"
                Return Me.DocNameF
            ' Italian name, for "I" or "IT".
            Case "I", "IT"
                Return Me.DocNameI
            ' English name, for "E" or "EN".
            Case "E", "EN"
                Return Me.DocNameE
            ' Any other code falls back to German. That includes culture names: "en-US"
            ' upper-cases to "EN-US", matches no case exactly and so returns DocNameD, the same
            ' value ToString gives.
            Case Else
                ' No second fallback is tried. If the German column holds no text, the caller gets
                ' that value as it stands.
                Return Me.DocNameD
        End Select

    End Function

    ''' <summary>
    ''' Uses the same code mapping as GetNameByLanguage but returns the longer text variants, which
    ''' allow 50 characters against 30 for the names. When a language is added, both methods need a
    ''' matching Case, or one of them will silently return German for it.
    ''' </summary>
    Public Function GetTextByLanguage(langCode As String) As String

        ' The same precondition applies here: a Nothing langCode throws on ToUpperInvariant before
        ' any case is tested.
        Select Case langCode.ToUpperInvariant
            Case "D", "DE"
                ' German text, for "D" or "DE".
                Return Me.DocNameTxtD
            Case "F", "FR"
                ' French text, for "F" or "FR".
                Return Me.DocNameTxtF
            Case "I", "IT"
                ' Italian text, for "I" or "IT".
                Return Me.DocNameTxtI
            Case "E", "EN"
                ' English text, for "E" or "EN".
                Return Me.DocNameTxtE
            ' An unmatched code, for example "es" or "de-CH", returns the German text.
            Case Else
                Return Me.DocNameTxtD
        End Select

    End Function

    ''' <summary>
    ''' Runs before a property value changes. For IsDefaultType it records which DocType is the
    ''' default at that moment, so OnPropertyChanged can still refer to it after the flag has
    ''' flipped.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanging(propertyName As String)
        ' Calling the base first keeps the base-class handling for every property, not only for
        ' IsDefaultType.
        MyBase.OnPropertyChanging(propertyName)
        ' Only IsDefaultType is handled. Every other property passes through after the base call.
        Select Case propertyName
            Case NameOf(IsDefaultType)
                ' Skipped when the row has no Manager, because DocTypes is reached through it.
                ' Also skipped while checkDefaultParamInProgress is set, so rows whose flag
                ' changes from inside OnlyOneDefaultParam neither rescan DocTypes nor replace
                ' their own remembered default.
                If Manager IsNot Nothing AndAlso checkDefaultParamInProgress = False Then
                    ' Takes the first row flagged as default, which is this row itself when the
                    ' current default is being cleared. With no default row, FirstOrDefault yields
                    ' Nothing. Example: A is the default and B is switched on, so B remembers A.
                    ' If A is then switched off, A remembers itself.
                    oldDefaultType = Me.Manager.DocTypes.Where(Function(itm) itm.IsDefaultType).FirstOrDefault
                End If

        End Select
    End Sub

    ''' <summary>
    ''' After IsDefaultType has changed, hands the single-default rule to
    ''' DocTypes.OnlyOneDefaultParam with a key chosen from the new value and the row remembered in
    ''' OnPropertyChanging.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(propertyName As String)
        ' The base notification is raised before the default handling below, for every property.
        MyBase.OnPropertyChanged(propertyName)
        ' As in OnPropertyChanging, the name is matched with NameOf, so renaming IsDefaultType
        ' keeps both hooks pointing at it.
        Select Case propertyName
            Case NameOf(IsDefaultType)
                ' The flag is Shared, so it blocks this handler on every DocType instance in the
                ' process, across all managers. Any IsDefaultType change made on any row while
                ' OnlyOneDefaultParam runs comes back here and stops at this test instead of
                ' starting another call.
                If Manager IsNot Nothing AndAlso checkDefaultParamInProgress = False Then
                    ' Set before the call so that the nested changes see it during the call.
                    checkDefaultParamInProgress = True
                    ' The row was switched on, so its own key is passed. Example: setting B to
                    ' True calls OnlyOneDefaultParam(B.Key).
                    If Me.IsDefaultType Then
                        Me.Manager.DocTypes.OnlyOneDefaultParam(Me.Key)
                    ElseIf oldDefaultType IsNot Nothing Then
                        ' The row was switched off, so the key of the row remembered in
                        ' OnPropertyChanging is passed instead. When this row was the default
                        ' being cleared, that is its own key. When no default existed,
                        ' oldDefaultType is Nothing and no call is made. The field keeps its last
                        ' captured value, because only OnPropertyChanging assigns it, under the
                        ' same Manager and flag conditions.
                        Me.Manager.DocTypes.OnlyOneDefaultParam(oldDefaultType.Key)
                    End If
                    ' Cleared after the call, so a later change to IsDefaultType on any row is
                    ' processed again.
                    checkDefaultParamInProgress = False
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Before the base commits the edit, the DocTypes collection checks the default setting against
    ''' this row through ValidationDefaultParam.
    ''' </summary>
    Public Overrides Sub EndEdit()
        ' The check is skipped for a row without a Manager. In that case only the base EndEdit
        ' runs.
        If Me.Manager IsNot Nothing Then Me.Manager.DocTypes.ValidationDefaultParam(Me)
        ' The base EndEdit runs last, so the default check sees the row while the edit is still
        ' open.
        MyBase.EndEdit()
    End Sub

    ''' <summary>
    ''' Reports success for every row. This type adds no field checks of its own in this override.
    ''' </summary>
    Protected Overrides Function Validating() As Boolean
        ' A constant True, whatever the column values, including an empty German name or a missing
        ' printer key.
        Return True
    End Function

    ''' <summary>
    ''' Returns True without touching any related records, so this override does nothing to the
    ''' DocHdrs, DocParams or DocHdrHists of a deleted type.
    ''' </summary>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Likewise, saves no related data. The child collections exposed below are not written from
    ''' this override.
    ''' </summary>
    Protected Overrides Function SaveReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Reacts when one of this row's related collections reports a change. Only the DocHdrs
    ''' relation is handled, and the DocParams and DocHdrHists relations pass through.
    ''' </summary>
    Private Sub DocType_RelCollectionChanged(sender As Object, e As RelCollectionChangedEventArgs) Handles MyBase.RelCollectionChanged
        Select Case e.PropertyName
            Case NameOf(DocHdrs)
                ' Only Add and Remove lead to a requery. Replace, Move and Reset actions on the
                ' collection are ignored here.
                If e.NotifyCollectionChangedEventArgs.Action = Specialized.NotifyCollectionChangedAction.Add _
                        OrElse e.NotifyCollectionChangedEventArgs.Action = Specialized.NotifyCollectionChangedAction.Remove Then
                    ' Requeries the manager-wide DocHdrs collection, not this row's own DocHdrs,
                    ' so the manager's document list follows an entry added to or removed from a
                    ' type. This line uses Manager without the Nothing check made elsewhere, so
                    ' the path relies on the row having a manager.
                    Me.Manager.DocHdrs.Requery()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The documents of this type, hidden from property grids. The collection is created on first
    ''' read, bound to the manager and to this row, and then kept in the relation store, so later
    ''' reads return the same instance.
    ''' </summary>
    <DisplayName("Dokumente")> <Browsable(False)>
    Public ReadOnly Property DocHdrs As DocHdrs
        Get
            ' Unlike the printer relations below, there is no Manager check. The collection is
            ' therefore created even when Manager is Nothing, and it receives Nothing as its
            ' manager.
            If GetRelObject(Of DocHdrs)(NameOf(DocHdrs)) Is Nothing Then
                ' The new collection is passed this row as its owner, which ties it to this
                ' DocType rather than to all documents.
                SetRelObject(NameOf(DocHdrs), New DocHdrs(Manager, Me))
            End If
            ' Read back through GetRelObject instead of returning the new instance directly, so
            ' callers always get what the relation store holds.
            Return GetRelObject(Of DocHdrs)(NameOf(DocHdrs))
        End Get
    End Property

    ''' <summary>
    ''' The parameter records of this type, built lazily in the same way as DocHdrs and kept in the
    ''' relation store under their own property name.
    ''' </summary>
    <DisplayName("Fakturen / Dokumente Parameter")> <Browsable(False)>
    Public ReadOnly Property DocParams As DocParams
        Get
            ' Created only when the store holds nothing for DocParams yet. A second read skips
            ' construction.
            If GetRelObject(Of DocParams)(NameOf(DocParams)) Is Nothing Then
                ' Built with the current Manager, which may be Nothing, and this row as owner.
                SetRelObject(NameOf(DocParams), New DocParams(Manager, Me))
            End If
            ' Returned from the store, not from the constructor call, so the first and later reads
            ' take the same path.
            Return GetRelObject(Of DocParams)(NameOf(DocParams))
        End Get
    End Property

    ''' <summary>
    ''' The document history of this type, built on first read like the other two child collections
    ''' and hidden from grids.
    ''' </summary>
    <DisplayName("Dokumentenhistorie")> <Browsable(False)>
    Public ReadOnly Property DocHdrHists As DocHdrHists
        Get
            ' The relation name doubles as the store key, so each collection property must use its
            ' own NameOf to avoid sharing a slot.
            If GetRelObject(Of DocHdrHists)(NameOf(DocHdrHists)) Is Nothing Then
                ' Constructed with this row as owner, so the history is scoped to this DocType.
                SetRelObject(NameOf(DocHdrHists), New DocHdrHists(Manager, Me))
            End If
            ' Later reads return the stored history collection without building a new one.
            Return GetRelObject(Of DocHdrHists)(NameOf(DocHdrHists))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Key>
    ''' <fielduse=hidden>
    ''' <prompt=>
    ''' <sort=1>
    ''' </summary>
    <DisplayName("Key")> <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
    <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
    <Editable(True)> <Browsable(False)>
    Public ReadOnly Property Key As Guid
        Get
            ' Primary key of the row, read-only in this class, so nothing here assigns it.
            ' OnPropertyChanged passes it to OnlyOneDefaultParam to identify this row.
            Return GetRowValue(Of Guid)(NameOf(Key))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp D>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch>
    ''' <sort=2>
    ''' </summary>
    <DisplayName("Dokumententyp D")> <Description("Feld: DocNameD. Name of DocType German Empty <caption=Dokumententyp D> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch> <sort=2>")>
    <Display(Name:="Dokumententyp D", Description:="Name of DocType German Empty", ShortName:="Dokumententyp D", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameD", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameD As String
        Get
            ' This column is returned by ToString and by both language fallbacks, so any unknown
            ' language code ends up here. Metadata limits it to 30 characters.
            Return GetRowValue(Of String)(NameOf(DocNameD))
        End Get
        Set(value As String)
            ' Writes straight to the row. This setter does not check the 30-character MaxLength.
            SetRowValue(NameOf(DocNameD), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp F>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.>
    ''' <sort=3>
    ''' </summary>
    <DisplayName("Dokumententyp F")> <Description("Feld: DocNameF. Name of DocType Franz. Empty <caption=Dokumententyp F> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.> <sort=3>")>
    <Display(Name:="Dokumententyp F", Description:="Name of DocType Franz. Empty", ShortName:="Dokumententyp F", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameF", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameF As String
        Get
            ' Selected by GetNameByLanguage for "F" and "FR". The metadata limit is 30 characters.
            Return GetRowValue(Of String)(NameOf(DocNameF))
        End Get
        Set(value As String)
            ' Stored as given. An empty value is returned as it is, with no fallback to German.
            SetRowValue(NameOf(DocNameF), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp I>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch>
    ''' <sort=4>
    ''' </summary>
    <DisplayName("Dokumententyp I")> <Description("Feld: DocNameI. Name of DocType Italian Empty <caption=Dokumententyp I> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch> <sort=4>")>
    <Display(Name:="Dokumententyp I", Description:="Name of DocType Italian Empty", ShortName:="Dokumententyp I", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameI", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameI As String
        Get
            ' Selected by GetNameByLanguage for "I" and "IT".
            Return GetRowValue(Of String)(NameOf(DocNameI))
        End Get
        Set(value As String)
            ' Plain row write. Nothing else in this class reacts to it.
            SetRowValue(NameOf(DocNameI), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp E>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch>
    ''' <sort=5>
    ''' </summary>
    <DisplayName("Dokumententyp E")> <Description("Feld: DocNameE. Name of DocType english Empty <caption=Dokumententyp E> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch> <sort=5>")>
    <Display(Name:="Dokumententyp E", Description:="Name of DocType english Empty", ShortName:="Dokumententyp E", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameE", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameE As String
        Get
            ' Selected by GetNameByLanguage for "E" and "EN".
            Return GetRowValue(Of String)(NameOf(DocNameE))
        End Get
        Set(value As String)
            ' Plain row write with no trimming or length check here.
            SetRowValue(NameOf(DocNameE), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp Text D>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch>
    ''' <sort=6>
    ''' </summary>
    <DisplayName("Dokumententyp Text D")> <Description("Feld: DocNameTxtD. Name of DocType German Empty <caption=Dokumententyp Text D> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch> <sort=6>")>
    <Display(Name:="Dokumententyp Text D", Description:="Name of DocType German Empty", ShortName:="Dokumententyp Text D", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Deutsch", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameTxtD", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameTxtD As String
        Get
            ' The longer German text, returned by GetTextByLanguage for "D", "DE" and for any
            ' unmatched code. The metadata limit is 50 characters.
            Return GetRowValue(Of String)(NameOf(DocNameTxtD))
        End Get
        Set(value As String)
            ' Stored without checks, and only this column backs the text fallback.
            SetRowValue(NameOf(DocNameTxtD), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp Text F>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.>
    ''' <sort=7>
    ''' </summary>
    <DisplayName("Dokumententyp Text F")> <Description("Feld: DocNameTxtF. Name of DocType Franz. Empty <caption=Dokumententyp Text F> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.> <sort=7>")>
    <Display(Name:="Dokumententyp Text F", Description:="Name of DocType Franz. Empty", ShortName:="Dokumententyp Text F", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Franz.", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameTxtF", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameTxtF As String
        Get
            ' Returned by GetTextByLanguage for "F" and "FR".
            Return GetRowValue(Of String)(NameOf(DocNameTxtF))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(DocNameTxtF), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp Text I>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch>
    ''' <sort=8>
    ''' </summary>
    <DisplayName("Dokumententyp Text I")> <Description("Feld: DocNameTxtI. Name of DocType Italian Empty <caption=Dokumententyp Text I> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch> <sort=8>")>
    <Display(Name:="Dokumententyp Text I", Description:="Name of DocType Italian Empty", ShortName:="Dokumententyp Text I", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Italienisch", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameTxtI", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameTxtI As String
        Get
            ' Returned by GetTextByLanguage for "I" and "IT".
            Return GetRowValue(Of String)(NameOf(DocNameTxtI))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(DocNameTxtI), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Dokumententyp Text E>
    ''' <fielduse=edit>
    ''' <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch>
    ''' <sort=9>
    ''' </summary>
    <DisplayName("Dokumententyp Text E")> <Description("Feld: DocNameTxtE. Name of DocType english Empty <caption=Dokumententyp Text E> <fielduse=edit> <prompt=Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch> <sort=9>")>
    <Display(Name:="Dokumententyp Text E", Description:="Name of DocType english Empty", ShortName:="Dokumententyp Text E", Prompt:="Typ z.B. Rechnung, Bestllung, Offerte, etc. auf Englisch", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DocNameTxtE", Usage:=Usage.Edit, MaxLength:=50)>
    <Editable(True)> <Browsable(True)>
    Public Property DocNameTxtE As String
        Get
            ' Returned by GetTextByLanguage for "E" and "EN".
            Return GetRowValue(Of String)(NameOf(DocNameTxtE))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(DocNameTxtE), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Lieferscheinnummer>
    ''' <fielduse=edit>
    ''' <prompt=Lieferscheinnummer>
    ''' <sort=10>
    ''' </summary>
    <DisplayName("Lieferscheinnummer")> <Description("Feld: ShowDeliveryInDetail. true if delivernumber column has to be shown <caption=Lieferscheinnummer> <fielduse=edit> <prompt=Lieferscheinnummer> <sort=10>")>
    <Display(Name:="Lieferscheinnummer", Description:="true if delivernumber column has to be shown", ShortName:="Lieferscheinnummer", Prompt:="Lieferscheinnummer", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ShowDeliveryInDetail", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property ShowDeliveryInDetail As Boolean
        Get
            ' A Boolean column flag. Nothing in this class reads it. It is only exposed for
            ' editing and for consumers elsewhere.
            Return GetRowValue(Of Boolean)(NameOf(ShowDeliveryInDetail))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(ShowDeliveryInDetail), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=ShowDetailDatum>
    ''' <fielduse=edit>
    ''' <prompt=ShowDetailDatum>
    ''' <sort=11>
    ''' </summary>
    <DisplayName("ShowDetailDatum")> <Description("Feld: ShowDetailDate. true if detaildatum column has to be shown <caption=ShowDetailDatum> <fielduse=edit> <prompt=ShowDetailDatum> <sort=11>")>
    <Display(Name:="ShowDetailDatum", Description:="true if detaildatum column has to be shown", ShortName:="ShowDetailDatum", Prompt:="ShowDetailDatum", Order:=11, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ShowDetailDate", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property ShowDetailDate As Boolean
        Get
            ' A Boolean column read like ShowDeliveryInDetail. No logic in this class depends on
            ' it.
            Return GetRowValue(Of Boolean)(NameOf(ShowDetailDate))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(ShowDetailDate), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Bemerkung>
    ''' <fielduse=edit>
    ''' <prompt=Bemerkungen zum Typ>
    ''' <sort=12>
    ''' </summary>
    <DisplayName("Bemerkung")> <Description("Feld: Notes. Empty <caption=Bemerkung> <fielduse=edit> <prompt=Bemerkungen zum Typ> <sort=12>")>
    <Display(Name:="Bemerkung", Description:="Empty", ShortName:="Bemerkung", Prompt:="Bemerkungen zum Typ", Order:=12, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Notes", Usage:=Usage.Edit, MaxLength:=2500)>
    <Editable(True)> <Browsable(True)>
    Public Property Notes As String
        Get
            ' A free-text remark, allowed up to 2500 characters by its metadata. No code here
            ' reads it.
            Return GetRowValue(Of String)(NameOf(Notes))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(Notes), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Standard>
    ''' <fielduse=edit>
    ''' <prompt=Standard Dokumententyp>
    ''' <sort=13>
    ''' </summary>
    <DisplayName("Standard")> <Description("Feld: IsDefaultType. true if default doctype (only one possible !!!) Empty <caption=Standard> <fielduse=edit> <prompt=Standard Dokumententyp> <sort=13>")>
    <Display(Name:="Standard", Description:="true if default doctype (only one possible !!!) Empty", ShortName:="Standard", Prompt:="Standard Dokumententyp", Order:=13, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsDefaultType", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property IsDefaultType As Boolean
        Get
            ' The flag that OnPropertyChanging and OnPropertyChanged watch. Reading it is also how
            ' OnPropertyChanging finds the current default among Manager.DocTypes.
            Return GetRowValue(Of Boolean)(NameOf(IsDefaultType))
        End Get
        Set(value As Boolean)
            ' The default handling depends on the property-changing and property-changed
            ' notifications for this name. A write that bypassed this setter would skip
            ' OnlyOneDefaultParam.
            SetRowValue(NameOf(IsDefaultType), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Adressespeicherung>
    ''' <fielduse=edit>
    ''' <prompt=Adresse in Dok gespeichert>
    ''' <sort=14>
    ''' </summary>
    <DisplayName("Adressespeicherung")> <Description("Feld: AdrStorInDoc. tru if adress have to be stored in doc record Empty <caption=Adressespeicherung> <fielduse=edit> <prompt=Adresse in Dok gespeichert> <sort=14>")>
    <Display(Name:="Adressespeicherung", Description:="tru if adress have to be stored in doc record Empty", ShortName:="Adressespeicherung", Prompt:="Adresse in Dok gespeichert", Order:=14, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AdrStorInDoc", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property AdrStorInDoc As Boolean
        Get
            ' A Boolean column flag with no logic attached in this class.
            Return GetRowValue(Of Boolean)(NameOf(AdrStorInDoc))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(AdrStorInDoc), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Verrechenbar>
    ''' <fielduse=edit>
    ''' <prompt=Ist verrechenbar>
    ''' <sort=15>
    ''' </summary>
    <DisplayName("Verrechenbar")> <Description("Feld: Settle. to be setteled (Verrechnen) <caption=Verrechenbar> <fielduse=edit> <prompt=Ist verrechenbar> <sort=15>")>
    <Display(Name:="Verrechenbar", Description:="to be setteled (Verrechnen)", ShortName:="Verrechenbar", Prompt:="Ist verrechenbar", Order:=15, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="Settle", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property Settle As Boolean
        Get
            ' A Boolean flag exposed for editing. This class does not branch on it.
            Return GetRowValue(Of Boolean)(NameOf(Settle))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(Settle), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Gutschrift>
    ''' <fielduse=edit>
    ''' <prompt=Gutschrift>
    ''' <sort=16>
    ''' </summary>
    <DisplayName("Gutschrift")> <Description("Feld: IsCredit. Ist der Typ für Gutschriften <caption=Gutschrift> <fielduse=edit> <prompt=Gutschrift> <sort=16>")>
    <Display(Name:="Gutschrift", Description:="Ist der Typ für Gutschriften", ShortName:="Gutschrift", Prompt:="Gutschrift", Order:=16, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="IsCredit", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property IsCredit As Boolean
        Get
            ' A Boolean flag marking the type for credits. This class does not branch on it.
            Return GetRowValue(Of Boolean)(NameOf(IsCredit))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(IsCredit), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Sortierindex>
    ''' <fielduse=edit>
    ''' <prompt=Sortierung in Auswahl>
    ''' <sort=17>
    ''' </summary>
    <DisplayName("Sortierindex")> <Description("Feld: SortIndex. Sorting in browsers <caption=Sortierindex> <fielduse=edit> <prompt=Sortierung in Auswahl> <sort=17>")>
    <Display(Name:="Sortierindex", Description:="Sorting in browsers", ShortName:="Sortierindex", Prompt:="Sortierung in Auswahl", Order:=17, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="SortIndex", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property SortIndex As Integer?
        Get
            ' Typed Integer?, so an unset index can come back as Nothing rather than 0. Code that
            ' sorts by it has to place the missing values itself.
            Return GetRowValue(Of Integer?)(NameOf(SortIndex))
        End Get
        Set(value As Integer?)
            ' Accepts Nothing, which clears the index.
            SetRowValue(NameOf(SortIndex), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Reportname>
    ''' <fielduse=edit>
    ''' <prompt=Crystalreportname>
    ''' <sort=18>
    ''' </summary>
    <DisplayName("Reportname")> <Description("Feld: ReportOri. Crystalreport for origin <caption=Reportname> <fielduse=edit> <prompt=Crystalreportname> <sort=18>")>
    <Display(Name:="Reportname", Description:="Crystalreport for origin", ShortName:="Reportname", Prompt:="Crystalreportname", Order:=18, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ReportOri", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property ReportOri As String
        Get
            ' A report name for the original print, limited to 30 characters. It is kept as text,
            ' not as a key to another table.
            Return GetRowValue(Of String)(NameOf(ReportOri))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(ReportOri), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Alle Seiten>
    ''' <fielduse=edit>
    ''' <prompt=Alle Seiten gleich>
    ''' <sort=19>
    ''' </summary>
    <DisplayName("Alle Seiten")> <Description("Feld: AllPageEqual. true if printer used for all pages <caption=Alle Seiten> <fielduse=edit> <prompt=Alle Seiten gleich> <sort=19>")>
    <Display(Name:="Alle Seiten", Description:="true if printer used for all pages", ShortName:="Alle Seiten", Prompt:="Alle Seiten gleich", Order:=19, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AllPageEqual", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property AllPageEqual As Boolean
        Get
            ' A Boolean print setting for the original. It is stored next to the four page printer
            ' keys but is not tied to them by any code here.
            Return GetRowValue(Of Boolean)(NameOf(AllPageEqual))
        End Get
        Set(value As Boolean)
            ' Plain row write. Changing it does not clear the page printer keys.
            SetRowValue(NameOf(AllPageEqual), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=20>
    ''' </summary>
    <DisplayName("Erste Seite")> <Description("Feld: PrintFPageKey. Printername for first page <caption=Erste Seite> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=20>")>
    <Display(Name:="Erste Seite", Description:="Printername for first page", ShortName:="Erste Seite", Prompt:="Printer für erste Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintFPageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintFPageKey As Guid?
        Get
            ' A nullable foreign key into tblPrinterDefNames. It is hidden from grids, where the
            ' PrintFPage relation carries the display order instead. Nothing means no first-page
            ' printer is set.
            Return GetRowValue(Of Guid?)(NameOf(PrintFPageKey))
        End Get
        Set(value As Guid?)
            ' The third argument names the relation property paired with this key. The PrintFPage
            ' getter only looks up again when its stored object is Nothing, so whether a new key
            ' shows a new printer depends on how SetRowValue treats that name.
            SetRowValue(NameOf(PrintFPageKey), value, NameOf(PrintFPage))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=20>
    ''' </summary>
    <DisplayName("Erste Seite")> <Description("Feld: PrintFPageKey. Printername for first page <caption=Erste Seite> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=20>")>
    <Display(Name:="Erste Seite", Description:="Printername for first page", ShortName:="Erste Seite", Prompt:="Printer für erste Seiten", Order:=20, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintFPageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintFPage As PrinterDefName
        Get
            ' Resolved lazily. On the first read, the printer definition whose Key field matches
            ' PrintFPageKey is looked up in Manager.PrinterDefNames and kept as a relation.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintFPage)) Is Nothing Then
                ' Without a Manager nothing can be looked up. Nothing is returned and nothing is
                ' stored, so a read after the row gets a manager tries again.
                If Manager Is Nothing Then Return Nothing
                ' FindItem receives the nullable key as it is, including Nothing when no
                ' first-page printer is set.
                SetRelObject(NameOf(PrintFPage), Manager.PrinterDefNames.FindItem("Key", PrintFPageKey))
            End If
            ' Returns whatever the store now holds, which is the found definition or Nothing when
            ' the lookup matched no row.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintFPage))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Folgeseite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=21>
    ''' </summary>
    <DisplayName("Folgeseite")> <Description("Feld: PrintMPageKey. Printername for middle page <caption=Folgeseite> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=21>")>
    <Display(Name:="Folgeseite", Description:="Printername for middle page", ShortName:="Folgeseite", Prompt:="Printer für weitere Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintMPageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintMPageKey As Guid?
        Get
            ' A nullable printer key for the following pages of the original, hidden in favour of
            ' the PrintMPage relation.
            Return GetRowValue(Of Guid?)(NameOf(PrintMPageKey))
        End Get
        Set(value As Guid?)
            ' Passes NameOf(PrintMPage) as the related property, keeping the key and its relation
            ' paired by name.
            SetRowValue(NameOf(PrintMPageKey), value, NameOf(PrintMPage))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Folgeseite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=21>
    ''' </summary>
    <DisplayName("Folgeseite")> <Description("Feld: PrintMPageKey. Printername for middle page <caption=Folgeseite> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=21>")>
    <Display(Name:="Folgeseite", Description:="Printername for middle page", ShortName:="Folgeseite", Prompt:="Printer für weitere Seiten", Order:=21, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintMPageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintMPage As PrinterDefName
        Get
            ' Looks up the following-page printer on the first read, using the same pattern as
            ' PrintFPage.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintMPage)) Is Nothing Then
                ' Returns Nothing without storing anything when the row has no manager.
                If Manager Is Nothing Then Return Nothing
                ' The match is on the "Key" field of PrinterDefNames, the same field named as
                ' PkFieldName in the metadata.
                SetRelObject(NameOf(PrintMPage), Manager.PrinterDefNames.FindItem("Key", PrintMPageKey))
            End If
            ' Later reads return the stored definition without another lookup, as long as the
            ' store holds one.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintMPage))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=22>
    ''' </summary>
    <DisplayName("Letzte Seite")> <Description("Feld: PrintLPageKey. Printername for last page <caption=Letzte Seite> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=22>")>
    <Display(Name:="Letzte Seite", Description:="Printername for last page", ShortName:="Letzte Seite", Prompt:="Printer für letzte Seite", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintLPageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintLPageKey As Guid?
        Get
            ' A nullable printer key for the last page of the original.
            Return GetRowValue(Of Guid?)(NameOf(PrintLPageKey))
        End Get
        Set(value As Guid?)
            ' Paired with PrintLPage through the third argument.
            SetRowValue(NameOf(PrintLPageKey), value, NameOf(PrintLPage))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=22>
    ''' </summary>
    <DisplayName("Letzte Seite")> <Description("Feld: PrintLPageKey. Printername for last page <caption=Letzte Seite> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=22>")>
    <Display(Name:="Letzte Seite", Description:="Printername for last page", ShortName:="Letzte Seite", Prompt:="Printer für letzte Seite", Order:=22, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintLPageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintLPage As PrinterDefName
        Get
            ' Looks up the last-page printer lazily from Manager.PrinterDefNames.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintLPage)) Is Nothing Then
                ' A row without a manager yields Nothing here.
                If Manager Is Nothing Then Return Nothing
                ' Looks up by PrintLPageKey. A key with no matching definition gives no printer.
                SetRelObject(NameOf(PrintLPage), Manager.PrinterDefNames.FindItem("Key", PrintLPageKey))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintLPage))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Einzelseite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=23>
    ''' </summary>
    <DisplayName("Einzelseite")> <Description("Feld: PrintSPageKey. Printername for single page <caption=Einzelseite> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=23>")>
    <Display(Name:="Einzelseite", Description:="Printername for single page", ShortName:="Einzelseite", Prompt:="Printer für Einseitiges Dokument", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintSPageKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintSPageKey As Guid?
        Get
            ' A nullable printer key for a one-page document, the fourth page slot next to first,
            ' following and last.
            Return GetRowValue(Of Guid?)(NameOf(PrintSPageKey))
        End Get
        Set(value As Guid?)
            ' Paired with PrintSPage through the third argument.
            SetRowValue(NameOf(PrintSPageKey), value, NameOf(PrintSPage))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Einzelseite>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=23>
    ''' </summary>
    <DisplayName("Einzelseite")> <Description("Feld: PrintSPageKey. Printername for single page <caption=Einzelseite> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=23>")>
    <Display(Name:="Einzelseite", Description:="Printername for single page", ShortName:="Einzelseite", Prompt:="Printer für Einseitiges Dokument", Order:=23, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintSPageKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintSPage As PrinterDefName
        Get
            ' Looks up the single-page printer lazily, following the same pattern as the other
            ' page slots.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintSPage)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' Looks up by PrintSPageKey in Manager.PrinterDefNames.
                SetRelObject(NameOf(PrintSPage), Manager.PrinterDefNames.FindItem("Key", PrintSPageKey))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintSPage))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Reportname Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Crystalreportname>
    ''' <sort=24>
    ''' </summary>
    <DisplayName("Reportname Kopie 1")> <Description("Feld: ReportCopy1. Crystalreport for first copy1 <caption=Reportname Kopie 1> <fielduse=edit> <prompt=Crystalreportname> <sort=24>")>
    <Display(Name:="Reportname Kopie 1", Description:="Crystalreport for first copy1", ShortName:="Reportname Kopie 1", Prompt:="Crystalreportname", Order:=24, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ReportCopy1", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property ReportCopy1 As String
        Get
            ' The report name for the first copy. It opens the Copy1 group, which repeats the
            ' original's report, all-pages flag and four page printers.
            Return GetRowValue(Of String)(NameOf(ReportCopy1))
        End Get
        Set(value As String)
            ' Plain row write, limited to 30 characters by metadata.
            SetRowValue(NameOf(ReportCopy1), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Alle Seiten Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Alle Seiten gleich>
    ''' <sort=25>
    ''' </summary>
    <DisplayName("Alle Seiten Kopie 1")> <Description("Feld: AllPageEqualCopy1. true if printer used for all pages <caption=Alle Seiten Kopie 1> <fielduse=edit> <prompt=Alle Seiten gleich> <sort=25>")>
    <Display(Name:="Alle Seiten Kopie 1", Description:="true if printer used for all pages", ShortName:="Alle Seiten Kopie 1", Prompt:="Alle Seiten gleich", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AllPageEqualCopy1", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property AllPageEqualCopy1 As Boolean
        Get
            ' The all-pages flag for the first copy, kept apart from AllPageEqual of the original.
            Return GetRowValue(Of Boolean)(NameOf(AllPageEqualCopy1))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(AllPageEqualCopy1), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=26>
    ''' </summary>
    <DisplayName("Erste Seite Kopie 1")> <Description("Feld: PrintFPageCopy1Key. Printername for first page <caption=Erste Seite Kopie 1> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=26>")>
    <Display(Name:="Erste Seite Kopie 1", Description:="Printername for first page", ShortName:="Erste Seite Kopie 1", Prompt:="Printer für erste Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintFPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintFPageCopy1Key As Guid?
        Get
            ' A nullable first-page printer key for the first copy. It is hidden from grids like
            ' the original's keys.
            Return GetRowValue(Of Guid?)(NameOf(PrintFPageCopy1Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintFPageCopy1, so the key and its relation must be renamed together.
            SetRowValue(NameOf(PrintFPageCopy1Key), value, NameOf(PrintFPageCopy1))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=26>
    ''' </summary>
    <DisplayName("Erste Seite Kopie 1")> <Description("Feld: PrintFPageCopy1Key. Printername for first page <caption=Erste Seite Kopie 1> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=26>")>
    <Display(Name:="Erste Seite Kopie 1", Description:="Printername for first page", ShortName:="Erste Seite Kopie 1", Prompt:="Printer für erste Seiten", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintFPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintFPageCopy1 As PrinterDefName
        Get
            ' Looks up the first copy's first-page printer on the first read.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintFPageCopy1)) Is Nothing Then
                ' Returns Nothing without a manager, leaving the slot empty for a later attempt.
                If Manager Is Nothing Then Return Nothing
                ' Uses PrintFPageCopy1Key, not the original's PrintFPageKey. Each copy resolves
                ' its own printer.
                SetRelObject(NameOf(PrintFPageCopy1), Manager.PrinterDefNames.FindItem("Key", PrintFPageCopy1Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintFPageCopy1))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Folgeseiten Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=27>
    ''' </summary>
    <DisplayName("Folgeseiten Kopie 1")> <Description("Feld: PrintMPageCopy1Key. Printername for middle page <caption=Folgeseiten Kopie 1> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=27>")>
    <Display(Name:="Folgeseiten Kopie 1", Description:="Printername for middle page", ShortName:="Folgeseiten Kopie 1", Prompt:="Printer für weitere Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintMPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintMPageCopy1Key As Guid?
        Get
            ' A nullable following-page printer key for the first copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintMPageCopy1Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintMPageCopy1.
            SetRowValue(NameOf(PrintMPageCopy1Key), value, NameOf(PrintMPageCopy1))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Folgeseiten Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=27>
    ''' </summary>
    <DisplayName("Folgeseiten Kopie 1")> <Description("Feld: PrintMPageCopy1Key. Printername for middle page <caption=Folgeseiten Kopie 1> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=27>")>
    <Display(Name:="Folgeseiten Kopie 1", Description:="Printername for middle page", ShortName:="Folgeseiten Kopie 1", Prompt:="Printer für weitere Seiten", Order:=27, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintMPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintMPageCopy1 As PrinterDefName
        Get
            ' Looks up lazily by PrintMPageCopy1Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintMPageCopy1)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' Looks up in the same PrinterDefNames collection used by the original's printers.
                SetRelObject(NameOf(PrintMPageCopy1), Manager.PrinterDefNames.FindItem("Key", PrintMPageCopy1Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintMPageCopy1))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=28>
    ''' </summary>
    <DisplayName("Letzte Seite Kopie 1")> <Description("Feld: PrintLPageCopy1Key. Printername for last page <caption=Letzte Seite Kopie 1> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=28>")>
    <Display(Name:="Letzte Seite Kopie 1", Description:="Printername for last page", ShortName:="Letzte Seite Kopie 1", Prompt:="Printer für letzte Seite", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintLPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintLPageCopy1Key As Guid?
        Get
            ' A nullable last-page printer key for the first copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintLPageCopy1Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintLPageCopy1.
            SetRowValue(NameOf(PrintLPageCopy1Key), value, NameOf(PrintLPageCopy1))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=28>
    ''' </summary>
    <DisplayName("Letzte Seite Kopie 1")> <Description("Feld: PrintLPageCopy1Key. Printername for last page <caption=Letzte Seite Kopie 1> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=28>")>
    <Display(Name:="Letzte Seite Kopie 1", Description:="Printername for last page", ShortName:="Letzte Seite Kopie 1", Prompt:="Printer für letzte Seite", Order:=28, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintLPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintLPageCopy1 As PrinterDefName
        Get
            ' Looks up lazily by PrintLPageCopy1Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintLPageCopy1)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' FindItem gets the key as it is, including Nothing.
                SetRelObject(NameOf(PrintLPageCopy1), Manager.PrinterDefNames.FindItem("Key", PrintLPageCopy1Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintLPageCopy1))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Einzelseite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=29>
    ''' </summary>
    <DisplayName("Einzelseite Kopie 1")> <Description("Feld: PrintSPageCopy1Key. Printername for single page <caption=Einzelseite Kopie 1> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=29>")>
    <Display(Name:="Einzelseite Kopie 1", Description:="Printername for single page", ShortName:="Einzelseite Kopie 1", Prompt:="Printer für Einseitiges Dokument", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintSPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintSPageCopy1Key As Guid?
        Get
            ' A nullable single-page printer key for the first copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintSPageCopy1Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintSPageCopy1.
            SetRowValue(NameOf(PrintSPageCopy1Key), value, NameOf(PrintSPageCopy1))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Einzelseite Kopie 1>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=29>
    ''' </summary>
    <DisplayName("Einzelseite Kopie 1")> <Description("Feld: PrintSPageCopy1Key. Printername for single page <caption=Einzelseite Kopie 1> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=29>")>
    <Display(Name:="Einzelseite Kopie 1", Description:="Printername for single page", ShortName:="Einzelseite Kopie 1", Prompt:="Printer für Einseitiges Dokument", Order:=29, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintSPageCopy1Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintSPageCopy1 As PrinterDefName
        Get
            ' Looks up lazily by PrintSPageCopy1Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintSPageCopy1)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' The lookup is the same as for the other slots and differs only in the key and
                ' the relation name.
                SetRelObject(NameOf(PrintSPageCopy1), Manager.PrinterDefNames.FindItem("Key", PrintSPageCopy1Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintSPageCopy1))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Reportname Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Crystalreportname>
    ''' <sort20=>
    ''' <sort=30>
    ''' </summary>
    <DisplayName("Reportname Kopie 2")> <Description("Feld: ReportCopy2. Crystalreport for second copy2 <caption=Reportname Kopie 2> <fielduse=edit> <prompt=Crystalreportname> <sort20=> <sort=30>")>
    <Display(Name:="Reportname Kopie 2", Description:="Crystalreport for second copy2", ShortName:="Reportname Kopie 2", Prompt:="Crystalreportname", Order:=30, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ReportCopy2", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property ReportCopy2 As String
        Get
            ' The report name for the second copy. It opens the Copy2 group, which mirrors Copy1
            ' field for field.
            Return GetRowValue(Of String)(NameOf(ReportCopy2))
        End Get
        Set(value As String)
            ' Plain row write, limited to 30 characters by metadata.
            SetRowValue(NameOf(ReportCopy2), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Alle Seiten Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Alle Seiten gleich>
    ''' <sort=31>
    ''' </summary>
    <DisplayName("Alle Seiten Kopie 2")> <Description("Feld: AllPageEqualCopy2. true if printer used for all pages <caption=Alle Seiten Kopie 2> <fielduse=edit> <prompt=Alle Seiten gleich> <sort=31>")>
    <Display(Name:="Alle Seiten Kopie 2", Description:="true if printer used for all pages", ShortName:="Alle Seiten Kopie 2", Prompt:="Alle Seiten gleich", Order:=31, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="AllPageEqualCopy2", Usage:=Usage.Edit)>
    <Editable(True)> <Browsable(True)>
    Public Property AllPageEqualCopy2 As Boolean
        Get
            ' The all-pages flag for the second copy.
            Return GetRowValue(Of Boolean)(NameOf(AllPageEqualCopy2))
        End Get
        Set(value As Boolean)
            ' Plain row write.
            SetRowValue(NameOf(AllPageEqualCopy2), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=32>
    ''' </summary>
    <DisplayName("Erste Seite Kopie 2")> <Description("Feld: PrintFPageCopy2Key. Printername for first page <caption=Erste Seite Kopie 2> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=32>")>
    <Display(Name:="Erste Seite Kopie 2", Description:="Printername for first page", ShortName:="Erste Seite Kopie 2", Prompt:="Printer für erste Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintFPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintFPageCopy2Key As Guid?
        Get
            ' A nullable first-page printer key for the second copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintFPageCopy2Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintFPageCopy2.
            SetRowValue(NameOf(PrintFPageCopy2Key), value, NameOf(PrintFPageCopy2))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Erste Seite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für erste Seiten>
    ''' <sort=32>
    ''' </summary>
    <DisplayName("Erste Seite Kopie 2")> <Description("Feld: PrintFPageCopy2Key. Printername for first page <caption=Erste Seite Kopie 2> <fielduse=edit> <prompt=Printer für erste Seiten> <sort=32>")>
    <Display(Name:="Erste Seite Kopie 2", Description:="Printername for first page", ShortName:="Erste Seite Kopie 2", Prompt:="Printer für erste Seiten", Order:=32, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintFPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintFPageCopy2 As PrinterDefName
        Get
            ' Looks up lazily by PrintFPageCopy2Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintFPageCopy2)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' Looks up in Manager.PrinterDefNames by its Key field.
                SetRelObject(NameOf(PrintFPageCopy2), Manager.PrinterDefNames.FindItem("Key", PrintFPageCopy2Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintFPageCopy2))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Folgeseiten Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=33>
    ''' </summary>
    <DisplayName("Folgeseiten Kopie 2")> <Description("Feld: PrintMPageCopy2Key. Printername for middle page <caption=Folgeseiten Kopie 2> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=33>")>
    <Display(Name:="Folgeseiten Kopie 2", Description:="Printername for middle page", ShortName:="Folgeseiten Kopie 2", Prompt:="Printer für weitere Seiten", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintMPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintMPageCopy2Key As Guid?
        Get
            ' A nullable following-page printer key for the second copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintMPageCopy2Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintMPageCopy2.
            SetRowValue(NameOf(PrintMPageCopy2Key), value, NameOf(PrintMPageCopy2))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Folgeseiten Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für weitere Seiten>
    ''' <sort=33>
    ''' </summary>
    <DisplayName("Folgeseiten Kopie 2")> <Description("Feld: PrintMPageCopy2Key. Printername for middle page <caption=Folgeseiten Kopie 2> <fielduse=edit> <prompt=Printer für weitere Seiten> <sort=33>")>
    <Display(Name:="Folgeseiten Kopie 2", Description:="Printername for middle page", ShortName:="Folgeseiten Kopie 2", Prompt:="Printer für weitere Seiten", Order:=33, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintMPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintMPageCopy2 As PrinterDefName
        Get
            ' Looks up lazily by PrintMPageCopy2Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintMPageCopy2)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' Same lookup as the other slots, with this copy's own key.
                SetRelObject(NameOf(PrintMPageCopy2), Manager.PrinterDefNames.FindItem("Key", PrintMPageCopy2Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintMPageCopy2))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=34>
    ''' </summary>
    <DisplayName("Letzte Seite Kopie 2")> <Description("Feld: PrintLPageCopy2Key. Printername for last page <caption=Letzte Seite Kopie 2> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=34>")>
    <Display(Name:="Letzte Seite Kopie 2", Description:="Printername for last page", ShortName:="Letzte Seite Kopie 2", Prompt:="Printer für letzte Seite", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintLPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintLPageCopy2Key As Guid?
        Get
            ' A nullable last-page printer key for the second copy.
            Return GetRowValue(Of Guid?)(NameOf(PrintLPageCopy2Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintLPageCopy2.
            SetRowValue(NameOf(PrintLPageCopy2Key), value, NameOf(PrintLPageCopy2))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Letzte Seite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für letzte Seite>
    ''' <sort=34>
    ''' </summary>
    <DisplayName("Letzte Seite Kopie 2")> <Description("Feld: PrintLPageCopy2Key. Printername for last page <caption=Letzte Seite Kopie 2> <fielduse=edit> <prompt=Printer für letzte Seite> <sort=34>")>
    <Display(Name:="Letzte Seite Kopie 2", Description:="Printername for last page", ShortName:="Letzte Seite Kopie 2", Prompt:="Printer für letzte Seite", Order:=34, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintLPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintLPageCopy2 As PrinterDefName
        Get
            ' Looks up lazily by PrintLPageCopy2Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintLPageCopy2)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' FindItem gets the key as it is, including Nothing.
                SetRelObject(NameOf(PrintLPageCopy2), Manager.PrinterDefNames.FindItem("Key", PrintLPageCopy2Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintLPageCopy2))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Einzelseite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=35>
    ''' </summary>
    <DisplayName("Einzelseite Kopie 2")> <Description("Feld: PrintSPageCopy2Key. Printername for single page <caption=Einzelseite Kopie 2> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=35>")>
    <Display(Name:="Einzelseite Kopie 2", Description:="Printername for single page", ShortName:="Einzelseite Kopie 2", Prompt:="Printer für Einseitiges Dokument", AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(FieldName:="PrintSPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(False)> <Browsable(False)>
    Public Property PrintSPageCopy2Key As Guid?
        Get
            ' A nullable single-page printer key for the second copy, the last printer slot in the
            ' class.
            Return GetRowValue(Of Guid?)(NameOf(PrintSPageCopy2Key))
        End Get
        Set(value As Guid?)
            ' Paired with PrintSPageCopy2.
            SetRowValue(NameOf(PrintSPageCopy2Key), value, NameOf(PrintSPageCopy2))
        End Set
    End Property

    ''' <summary>
    ''' <caption=Einzelseite Kopie 2>
    ''' <fielduse=edit>
    ''' <prompt=Printer für Einseitiges Dokument>
    ''' <sort=35>
    ''' </summary>
    <DisplayName("Einzelseite Kopie 2")> <Description("Feld: PrintSPageCopy2Key. Printername for single page <caption=Einzelseite Kopie 2> <fielduse=edit> <prompt=Printer für Einseitiges Dokument> <sort=35>")>
    <Display(Name:="Einzelseite Kopie 2", Description:="Printername for single page", ShortName:="Einzelseite Kopie 2", Prompt:="Printer für Einseitiges Dokument", Order:=35, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrintSPageCopy2Key", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblPrinterDefNames", PkFieldName:="Key")>
    <Editable(True)> <Browsable(True)>
    Public ReadOnly Property PrintSPageCopy2 As PrinterDefName
        Get
            ' Looks up lazily by PrintSPageCopy2Key.
            If GetRelObject(Of PrinterDefName)(NameOf(PrintSPageCopy2)) Is Nothing Then
                ' Without a manager, nothing is returned or stored.
                If Manager Is Nothing Then Return Nothing
                ' Looks up in Manager.PrinterDefNames like every other page slot.
                SetRelObject(NameOf(PrintSPageCopy2), Manager.PrinterDefNames.FindItem("Key", PrintSPageCopy2Key))
            End If
            ' Returns the stored definition.
            Return GetRelObject(Of PrinterDefName)(NameOf(PrintSPageCopy2))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Reportname EZ>
    ''' <fielduse=edit>
    ''' <prompt=Crystalreportname>
    ''' <sort26=>
    ''' <sort=36>
    ''' </summary>
    <DisplayName("Reportname EZ")> <Description("Feld: ReportPaySlip. Printername for paymentslip <caption=Reportname EZ> <fielduse=edit> <prompt=Crystalreportname> <sort26=> <sort=36>")>
    <Display(Name:="Reportname EZ", Description:="Printername for paymentslip", ShortName:="Reportname EZ", Prompt:="Crystalreportname", Order:=36, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="ReportPaySlip", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property ReportPaySlip As String
        Get
            ' A report name held as text of up to 30 characters, like ReportOri and the copy
            ' reports.
            Return GetRowValue(Of String)(NameOf(ReportPaySlip))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(ReportPaySlip), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Prinetername>
    ''' <fielduse=edit>
    ''' <prompt=Printername EZ>
    ''' <sort=37>
    ''' </summary>
    <DisplayName("Prinetername")> <Description("Feld: PrinterPaySlip. Printername for paymentslip <caption=Prinetername> <fielduse=edit> <prompt=Printername EZ> <sort=37>")>
    <Display(Name:="Prinetername", Description:="Printername for paymentslip", ShortName:="Prinetername", Prompt:="Printername EZ", Order:=37, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="PrinterPaySlip", Usage:=Usage.Edit, MaxLength:=30)>
    <Editable(True)> <Browsable(True)>
    Public Property PrinterPaySlip As String
        Get
            ' Unlike the page printers, this is a plain string of up to 30 characters, not a key
            ' into tblPrinterDefNames. It has no relation property and no lookup.
            Return GetRowValue(Of String)(NameOf(PrinterPaySlip))
        End Get
        Set(value As String)
            ' Stored as given. Nothing checks it against the printer definitions.
            SetRowValue(NameOf(PrinterPaySlip), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Betreff D>
    ''' <fielduse=edit>
    ''' <prompt=Betreff auf Deutsch>
    ''' <sort=38>
    ''' </summary>
    <DisplayName("Betreff D")> <Description("Feld: EmailSubjectD. subject text german <caption=Betreff D> <fielduse=edit> <prompt=Betreff auf Deutsch> <sort=38>")>
    <Display(Name:="Betreff D", Description:="subject text german", ShortName:="Betreff D", Prompt:="Betreff auf Deutsch", Order:=38, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailSubjectD", Usage:=Usage.Edit, MaxLength:=150)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailSubjectD As String
        Get
            ' The German e-mail subject, up to 150 characters. Unlike the names, no method in this
            ' class picks a subject by language code, so callers choose the column themselves.
            Return GetRowValue(Of String)(NameOf(EmailSubjectD))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailSubjectD), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Betreff F>
    ''' <fielduse=edit>
    ''' <prompt=Betreff auf Französisch>
    ''' <sort=39>
    ''' </summary>
    <DisplayName("Betreff F")> <Description("Feld: EmailSubjectF. subject text french <caption=Betreff F> <fielduse=edit> <prompt=Betreff auf Französisch> <sort=39>")>
    <Display(Name:="Betreff F", Description:="subject text french", ShortName:="Betreff F", Prompt:="Betreff auf Französisch", Order:=39, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailSubjectF", Usage:=Usage.Edit, MaxLength:=150)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailSubjectF As String
        Get
            ' The French e-mail subject, up to 150 characters.
            Return GetRowValue(Of String)(NameOf(EmailSubjectF))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailSubjectF), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Betreff I>
    ''' <fielduse=edit>
    ''' <prompt=Betreff auf Italienisch>
    ''' <sort=40>
    ''' </summary>
    <DisplayName("Betreff I")> <Description("Feld: EmailSubjectI. subject text italian <caption=Betreff I> <fielduse=edit> <prompt=Betreff auf Italienisch> <sort=40>")>
    <Display(Name:="Betreff I", Description:="subject text italian", ShortName:="Betreff I", Prompt:="Betreff auf Italienisch", Order:=40, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailSubjectI", Usage:=Usage.Edit, MaxLength:=150)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailSubjectI As String
        Get
            ' The Italian e-mail subject, up to 150 characters.
            Return GetRowValue(Of String)(NameOf(EmailSubjectI))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailSubjectI), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Betreff E>
    ''' <fielduse=edit>
    ''' <prompt=Betreff auf Englisch>
    ''' <sort=41>
    ''' </summary>
    <DisplayName("Betreff E")> <Description("Feld: EmailSubjectE. subject text english <caption=Betreff E> <fielduse=edit> <prompt=Betreff auf Englisch> <sort=41>")>
    <Display(Name:="Betreff E", Description:="subject text english", ShortName:="Betreff E", Prompt:="Betreff auf Englisch", Order:=41, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailSubjectE", Usage:=Usage.Edit, MaxLength:=150)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailSubjectE As String
        Get
            ' The English e-mail subject, up to 150 characters.
            Return GetRowValue(Of String)(NameOf(EmailSubjectE))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailSubjectE), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Deutsch>
    ''' <fielduse=edit>
    ''' <prompt=E-Mail Text auf Deutsch>
    ''' <sort=42>
    ''' </summary>
    <DisplayName("Deutsch")> <Description("Feld: EmailTextD. subject text german <caption=Deutsch> <fielduse=edit> <prompt=E-Mail Text auf Deutsch> <sort=42>")>
    <Display(Name:="Deutsch", Description:="subject text german", ShortName:="Deutsch", Prompt:="E-Mail Text auf Deutsch", Order:=42, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailTextD", Usage:=Usage.Edit, MaxLength:=-1)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailTextD As String
        Get
            ' The German e-mail body. Its metadata carries MaxLength -1 instead of a character
            ' count like the subject fields.
            Return GetRowValue(Of String)(NameOf(EmailTextD))
        End Get
        Set(value As String)
            ' Plain row write. This setter applies no length limit.
            SetRowValue(NameOf(EmailTextD), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Französisch>
    ''' <fielduse=edit>
    ''' <prompt=E-Mail Text auf Französisch>
    ''' <sort=43>
    ''' </summary>
    <DisplayName("Französisch")> <Description("Feld: EmailTextF. subject text french <caption=Französisch> <fielduse=edit> <prompt=E-Mail Text auf Französisch> <sort=43>")>
    <Display(Name:="Französisch", Description:="subject text french", ShortName:="Französisch", Prompt:="E-Mail Text auf Französisch", Order:=43, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailTextF", Usage:=Usage.Edit, MaxLength:=-1)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailTextF As String
        Get
            ' The French e-mail body, with the same MaxLength -1 metadata.
            Return GetRowValue(Of String)(NameOf(EmailTextF))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailTextF), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Italienisch>
    ''' <fielduse=edit>
    ''' <prompt=E-Mail Text auf Italienisch>
    ''' <sort=44>
    ''' </summary>
    <DisplayName("Italienisch")> <Description("Feld: EmailTextI. subject text italian <caption=Italienisch> <fielduse=edit> <prompt=E-Mail Text auf Italienisch> <sort=44>")>
    <Display(Name:="Italienisch", Description:="subject text italian", ShortName:="Italienisch", Prompt:="E-Mail Text auf Italienisch", Order:=44, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailTextI", Usage:=Usage.Edit, MaxLength:=-1)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailTextI As String
        Get
            ' The Italian e-mail body.
            Return GetRowValue(Of String)(NameOf(EmailTextI))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailTextI), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Englisch>
    ''' <fielduse=edit>
    ''' <prompt=E-Mail Text auf Englisch>
    ''' <sort=45>
    ''' </summary>
    <DisplayName("Englisch")> <Description("Feld: EmailTextE. subject text english <caption=Englisch> <fielduse=edit> <prompt=E-Mail Text auf Englisch> <sort=45>")>
    <Display(Name:="Englisch", Description:="subject text english", ShortName:="Englisch", Prompt:="E-Mail Text auf Englisch", Order:=45, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="EmailTextE", Usage:=Usage.Edit, MaxLength:=-1)>
    <Editable(True)> <Browsable(True)>
    Public Property EmailTextE As String
        Get
            ' The English e-mail body. Like the subjects, the four bodies have no language
            ' selector in this class.
            Return GetRowValue(Of String)(NameOf(EmailTextE))
        End Get
        Set(value As String)
            ' Plain row write.
            SetRowValue(NameOf(EmailTextE), value)
        End Set
    End Property

    ''' <summary>
    ''' <caption=Aenderungsdatum>
    ''' <fielduse=view>
    ''' <prompt=Aenderungsdatum>
    ''' <sort=47>
    ''' </summary>
    <DisplayName("Aenderungsdatum")> <Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=47>")>
    <Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=47, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.View)>
    <Editable(False)> <Browsable(True)>
    Public ReadOnly Property DateEdited As Date
        Get
            ' Read-only here, with no setter, so this class never changes it. It uses the string
            ' "DateEdited" instead of NameOf, so renaming the property does not rename the column
            ' it reads. The second argument gives GetRowValue a default Date.
            Return GetRowValue("DateEdited", New Date(1900, 1, 1))
        End Get
    End Property

    ''' <summary>
    ''' <caption=Erfasser>
    ''' <fielduse=view>
    ''' <prompt=Erfasser>
    ''' <sort=48>
    ''' </summary>
    <DisplayName("Erfasser")> <Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=48>")>
    <Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=48, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.View, MaxLength:=25)>
    <Editable(False)> <Browsable(True)>
    Public ReadOnly Property UserEdited As String
        Get
            ' Read-only, with "sys" passed to GetRowValue as the default value for this column.
            Return GetRowValue(Of String)(NameOf(UserEdited), "sys")
        End Get
    End Property


    ''' <summary>
    ''' Retrieves the typed manager (has been set in parent collection container)
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)> <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            ' Returns the same object as Manager. It is marked Obsolete with the error flag False,
            ' so existing callers get a compiler warning but still compile.
            Return Manager
        End Get
    End Property

    ''' <summary>
    ''' Used for wrapper class to get always the derived object 
    ''' </summary>
    <Browsable(True)> <[ReadOnly](True)>
    Public ReadOnly Property Myself As DocType
        Get
            ' Returns this instance, typed as DocType. Code that only has this property's value
            ' still gets the whole row object with all its members.
            Return Me
        End Get
    End Property


End Class
