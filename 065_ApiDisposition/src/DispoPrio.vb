' Maps rows of tblDispoPrios to DispoPrio objects that hold a numeric priority, its text, a colour
' string and a comment, and groups those objects in the DispoPrios collection. Fields are read and
' written through GetRowValue and SetRowValue. The colour string is converted to a WPF brush, and
' a change notice for that brush is raised with each reported DispoPrioColor change. Each priority
' lazily builds a DispoShorts collection for itself and caches it as a related object. ItemByPk
' finds a priority by its Guid key with a linear scan.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: <b>tblDispoPrios</b>. <br></br>
''' Table of prioritytypes of dispo
''' </summary>
<DisplayName("Dispostionpriortäten")>
<System.ComponentModel.Description("Tabelle: tblDispoPrios. Table of prioritytypes of dispo")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoPrios", DataTableName:="DispoPrios", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoPrio
  Inherits DataRowObject(Of DispositionManager)

  ''' <summary>
  ''' Rebuilt from DispoPrioColor on every read; OnPropertyChanged supplies its change notice.
  ''' </summary>
  Public ReadOnly Property DispoPrioColorPreviewBrush As System.Windows.Media.SolidColorBrush
    Get
      ' Null, empty or whitespace colours return Nothing, so a blank colour shows no brush.
      If Not String.IsNullOrWhiteSpace(DispoPrioColor) Then
        ' The text is parsed by CInt as a signed ARGB integer. For example, "-65536" is
        ' 0xFFFF0000: A=255, R=255, G=0, B=0, an opaque red. Text that is not a number throws an
        ' InvalidCastException.
        Dim tmp = System.Drawing.Color.FromArgb(CInt(DispoPrioColor))
        ' Each channel is copied into a System.Windows.Media colour for the WPF brush.
        Return New System.Windows.Media.SolidColorBrush() With {.Color = System.Windows.Media.Color.FromArgb(tmp.A, tmp.R, tmp.G, tmp.B)}
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' When the stored colour changes, the dependent brush is announced too, so a bound preview
  ''' refreshes.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    Select Case propertyName
      Case "DispoPrioColor"
        ' The brush notice is raised before the notice for DispoPrioColor itself.
        MyBase.OnPropertyChanged("DispoPrioColorPreviewBrush")
    End Select
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  Public Overrides Function ToString() As String
    ' Lists and combo boxes show the priority text; an unset text shows as "".
    Return DispoPrioText
  End Function

  ''' <summary>
  ''' Every row passes validation; no field is checked here.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Deleting a priority removes nothing related; the method only reports success.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Saving writes no related data; the method only reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' The empty display name and Browsable(False) keep this child collection out of generated grids
  ''' and property views.
  ''' </summary>
  <DisplayName("")>
  <Browsable(False)>
  Public ReadOnly Property DispoShorts() As DispoShorts
    Get
      ' The child collection is built only on first access, then reused from the related-object
      ' cache.
      If GetRelObject(Of DispoShorts)("DispoShorts") Is Nothing Then
        ' Passes this priority as the parent of the new DispoShorts collection, together with
        ' Me.Manager exactly as it is, even when that is Nothing.
        Me.SetRelObject("DispoShorts", New DispoShorts(Me.Manager, Me))
      End If
      Return GetRelObject(Of DispoShorts)("DispoShorts")
    End Get
  End Property

  ''' <summary>
  ''' Feld:  Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key() As System.Guid
    Get
      ' Read-only primary key; this class offers no way to change it.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld:  DispoPrio. Priority <caption=Priorität> <fielduse=mand> <prompt=Priorität des Eintrags> <sort=2>
  ''' </summary>
  <DisplayName("Priorität")>
  <Description("Feld: DispoPrio. Priority <caption=Priorität> <fielduse=mand> <prompt=Priorität des Eintrags> <sort=2>")>
  <Display(Name:="Priorität", Description:="Priority", ShortName:="Priorität", Prompt:="Priorität des Eintrags", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DispoPrio", Usage:=Usage.Mandatory)>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public Property DispoPrio() As Integer
    Get
      ' A missing value reads as 0.
      Return GetRowValue(Of Integer)("DispoPrio", 0)
    End Get
    Set(ByVal value As Integer)
      ' The setter accepts any Integer; no range is enforced here.
      SetRowValue(Of Integer)("DispoPrio", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld:  DispoPrioText. desc of priority <caption=Priorität> <fielduse=edit> <prompt=> <sort=3>
  ''' </summary>
  <DisplayName("Priorität")>
  <Description("Feld: DispoPrioText. desc of priority <caption=Priorität> <fielduse=edit> <prompt=> <sort=3>")>
  <Display(Name:="Priorität", Description:="desc of priority", ShortName:="Priorität", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DispoPrioText", Usage:=Usage.Edit, MaxLength:=15)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DispoPrioText() As String
    Get
      ' A missing text reads as "", which is also what ToString returns.
      Return GetRowValue(Of String)("DispoPrioText", "")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DispoPrioText", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld:  DispoPrioColor. <caption=Farbe> <fielduse=mand> <prompt=Farbe in Anzeige der Priorität> <sort=4>
  ''' </summary>
  <DisplayName("Farbe")>
  <Description("Feld: DispoPrioColor. <caption=Farbe> <fielduse=mand> <prompt=Farbe in Anzeige der Priorität> <sort=4>")>
  <Display(Name:="Farbe", ShortName:="Farbe", Prompt:="Farbe in Anzeige der Priorität", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DispoPrioColor", Usage:=Usage.Mandatory, MaxLength:=2000)>
  <Editable(True)>
  <Required>
  <Browsable(True)>
  Public Property DispoPrioColor() As String
    Get
      ' No default value is supplied; an unset colour reads as "" despite Usage.Mandatory.
      Return GetRowValue(Of String)("DispoPrioColor")
    End Get
    Set(ByVal value As String)
      ' The value is stored as text. The preview brush parses it back with CInt, so only numeric
      ' text gives a brush.
      SetRowValue(Of String)("DispoPrioColor", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld:  DispoPrioComment. comment to the priority <caption=Kommentar> <fielduse=edit> <prompt=Kommentaar zu Priorität> <sort=5>
  ''' </summary>
  <DisplayName("Kommentar")>
  <Description("Feld: DispoPrioComment. comment to the priority <caption=Kommentar> <fielduse=edit> <prompt=Kommentaar zu Priorität> <sort=5>")>
  <Display(Name:="Kommentar", Description:="comment to the priority", ShortName:="Kommentar", Prompt:="Kommentaar zu Priorität", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DispoPrioComment", Usage:=Usage.Edit, MaxLength:=1500)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DispoPrioComment() As String
    Get
      ' No default value is supplied, yet an unset comment reads as an empty
      ' string.
      Return GetRowValue(Of String)("DispoPrioComment")
    End Get
    Set(ByVal value As String)
      ' The text is stored as given, with no length check here.
      SetRowValue(Of String)("DispoPrioComment", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=7>
  ''' </summary>
  <DisplayName("Speicherungsdatum")>
  <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=7>")>
  <Display(Name:="Speicherungsdatum", Description:="Date saved", ShortName:="Speicherungsdatum", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' 1 January 1900 marks a row without a recorded save date, so callers never see Nothing.
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=8>
  ''' </summary>
  <DisplayName("Benutzer")>
  <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=8>")>
  <Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' "sys" is returned when no user name is recorded.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' Gives a compiler warning, not an error, because of the False argument. It returns the same
  ''' manager object as Manager.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property DispositionManager() As DispositionManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Lets a binding or grid column reach the whole priority object.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As DispoPrio
    Get
      Return Me
    End Get
  End Property

End Class

''' <summary>
''' Tabelle: <b>tblDispoPrios</b>. <br></br>
''' Table of prioritytypes of dispo
''' </summary>
<DisplayName("Dispostionpriortäten")>
<System.ComponentModel.Description("Tabelle: tblDispoPrios. Table of prioritytypes of dispo")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoPrios", DataTableName:="DispoPrios", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoPrios
  Inherits Table(Of DispoPrio, DispositionManager)

#Region "C'tors inkl. Init"

  ''' <summary>
  ''' Only code inside this assembly can create these collections.
  ''' </summary>
  Friend Sub New(ByVal manager As DispositionManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' The noLoadData flag goes to the base constructor unchanged.
  ''' </summary>
  Friend Sub New(ByVal manager As DispositionManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String, ByVal sort As String)
    ' Passes Nothing as the list delegate, so the rows come from the filter and sort given here.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String)
    ' Same as the filter-and-sort overload, with an empty sort string.
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoPrio)), ByVal sort As String, ByVal sourceList As DispoPrios)
    ' Builds the collection from the getList delegate, with sourceList passed to the base
    ' constructor.
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoPrio)), ByVal sourceList As DispoPrios)
    ' Same as the overload above, with an empty sort string.
    MyBase.New(manager, getList, "", sourceList)
  End Sub

#End Region


  ''' <summary>
  ''' Gives a compiler warning when used; it returns the same object as Manager.
  ''' </summary>
  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property DispositionManager() As DispositionManager
    Get
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Shadows the base ItemByPk, so only calls made through a DispoPrios reference reach this scan.
  ''' </summary>
  Public Shadows Function ItemByPk(ByVal key As Guid) As DispoPrio
    ' An empty collection returns Nothing at once.
    If MyBase.Count <= 0 Then Return Nothing
    ' Checks items in order with value equality of the Guids. The first match wins, and the result
    ' is Nothing if no key matches.
    Return (From itm In Me Where Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

End Class
