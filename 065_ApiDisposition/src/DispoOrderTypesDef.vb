' Maps rows of tblDispoOrderTypesDef to DispoOrderTypesDef objects that link a dispo order type
' key to a colour string, and groups those objects in the DispoOrderTypesDefs collection. Column
' values are read and written through GetRowValue and SetRowValue. The colour string is turned
' into a WPF brush, and a change notice for that brush is raised whenever a DispoTypeColor change
' is reported. The order type is found lazily through the manager's DispoOrderTypes and cached as
' a related object. A collection built from one DispoOrderType filters on that type's key and
' stamps the key onto each item inserted into it.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Tabelle: <b>tblDispoOrderTypesDef</b>. <br></br>
''' Table ith relation to Dispo Order Types for defining the color per dashboard like Mulde stellen, Transport, etc.
''' </summary>
<DisplayName("Dispoordertypendefinition")>
<System.ComponentModel.Description("Tabelle: tblDispoOrderTypesDef. Table ith relation to Dispo Order Types for defining the color per dashboard like Mulde stellen, Transport, etc.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoOrderTypesDef", DataTableName:="DispoOrderTypesDef", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoOrderTypesDef
  Inherits DataRowObject(Of DispositionManager)

  ''' <summary>
  ''' Computed on every read and never stored. Its only change notice comes from OnPropertyChanged
  ''' when DispoTypeColor changes.
  ''' </summary>
  Public ReadOnly Property DispoTypeColorPreviewBrush As System.Windows.Media.SolidColorBrush
    Get
      ' Null, empty and whitespace-only colours give Nothing, so a bound preview shows no brush
      ' instead of failing.
      If Not String.IsNullOrWhiteSpace(DispoTypeColor) Then
        ' CInt parses the string as a signed 32-bit ARGB value. A non-numeric string makes CInt
        ' throw an InvalidCastException, and a value outside the Int32 range throws an
        ' OverflowException. For example, "-16776961" is 0xFF0000FF, which gives A=255, R=0, G=0,
        ' B=255, an opaque blue.
        Dim tmp = System.Drawing.Color.FromArgb(CInt(DispoTypeColor))
        ' The System.Drawing colour is copied channel by channel into a System.Windows.Media
        ' colour, because the WPF brush cannot take the GDI+ type directly.
        Return New System.Windows.Media.SolidColorBrush() With {.Color = System.Windows.Media.Color.FromArgb(tmp.A, tmp.R, tmp.G, tmp.B)}
      Else
        Return Nothing
      End If
    End Get
  End Property

  ''' <summary>
  ''' Turns a change of the stored colour into a notice for the derived brush as well. Without this,
  ''' bindings to DispoTypeColorPreviewBrush would keep showing the old colour.
  ''' </summary>
  Protected Overrides Sub OnPropertyChanged(ByVal propertyName As String)
    Select Case propertyName
      Case "DispoTypeColor"
        ' The brush notice is raised before the notice for the colour property itself.
        MyBase.OnPropertyChanged("DispoTypeColorPreviewBrush")
    End Select
    MyBase.OnPropertyChanged(propertyName)
  End Sub

  ''' <summary>
  ''' A list of these rows shows the raw colour number, not the order type name.
  ''' </summary>
  Public Overrides Function ToString() As String
    ' Returns "" when DispoTypeColor is unset; it has no default value.
    Return DispoTypeColor
  End Function

  ''' <summary>
  ''' Accepts every row without checking any field.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Nothing related is removed when a row is deleted; the method only reports success.
  ''' </summary>
  Protected Overrides Function DeleteReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' No related data is written on save; the method only reports success.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ''' <summary>
  ''' Feld:  Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>
  ''' </summary>
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=Key> <nosearch> <nofilter> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Prompt:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key() As System.Guid
    Get
      ' The primary key has no setter here, so this class never changes it.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ''' <summary>
  ''' Feld:  OrderTypeKey. typecode <caption=Typencode> <fielduse=edit> <prompt=Typencode des Dispo Order Typs> <sort=2>
  ''' </summary>
  <DisplayName("Typencode")>
  <Description("Feld: OrderTypeKey. typecode <caption=Typencode> <fielduse=edit> <prompt=Typencode des Dispo Order Typs> <sort=2>")>
  <Display(Name:="Typencode", Description:="typecode", ShortName:="Typencode", Prompt:="Typencode des Dispo Order Typs", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="OrderTypeKey", Usage:=Usage.Edit, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key")>
  <Editable(False)>
  <Browsable(False)>
  Public Property OrderTypeKey() As Nullable(Of System.Guid)
    Get
      ' Nothing in the column comes back as a Guid? without a value, which stands for a row with
      ' no order type.
      Return GetRowValue(Of System.Guid?)("OrderTypeKey")
    End Get
    Set(ByVal value As Nullable(Of System.Guid))
      ' The third argument is "OrderType", the same name under which the OrderType property caches
      ' its related object.
      SetRowValue(Of System.Guid?)("OrderTypeKey", value, "OrderType")
    End Set
  End Property

  ''' <summary>
  ''' Feld:  OrderTypeKey. typecode <caption=Typencode> <fielduse=edit> <prompt=Typencode des Dispo Order Typs> <sort=2>
  ''' </summary>
  <DisplayName("Typencode")>
  <Description("Feld: OrderTypeKey. typecode <caption=Typencode> <fielduse=edit> <prompt=Typencode des Dispo Order Typs> <sort=2>")>
  <Display(Name:="Typencode", Description:="typecode", ShortName:="Typencode", Prompt:="Typencode des Dispo Order Typs", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="OrderTypeKey", Usage:=Usage.Edit, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblDispoOrderTypes", PkFieldName:="Key")>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property OrderType() As DispoOrderType
    Get
      ' Lazy lookup: the manager's list is searched only while no related object is cached under
      ' "OrderType".
      If GetRelObject(Of DispoOrderType)("OrderType") Is Nothing Then
        ' Without a manager there is nowhere to look, so the method returns Nothing and caches
        ' nothing. A later read after a manager is attached tries the lookup again.
        If Me.Manager Is Nothing Then Return Nothing
        ' FindItem matches the "Key" column of DispoOrderTypes against this row's OrderTypeKey,
        ' and the result is cached under "OrderType".
        Me.SetRelObject("OrderType", Me.Manager.DispoOrderTypes.FindItem("Key", OrderTypeKey))
      End If
      Return GetRelObject(Of DispoOrderType)("OrderType")
    End Get
  End Property

  ''' <summary>
  ''' Feld:  DispoTypeColor. Key to docparam <caption=Fakturaparameter> <fielduse=edit> <prompt=Schlüssel zu Fakturaparameter> <sort=3>
  ''' </summary>
  <DisplayName("Fakturaparameter")>
  <Description("Feld: DispoTypeColor. Key to docparam <caption=Fakturaparameter> <fielduse=edit> <prompt=Schlüssel zu Fakturaparameter> <sort=3>")>
  <Display(Name:="Fakturaparameter", Description:="Key to docparam", ShortName:="Fakturaparameter", Prompt:="Schlüssel zu Fakturaparameter", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DispoTypeColor", Usage:=Usage.Edit, MaxLength:=2500)>
  <Editable(True)>
  <Browsable(True)>
  Public Property DispoTypeColor() As String
    Get
      ' No default value is supplied, yet an unset colour comes back as "".
      Return GetRowValue(Of String)("DispoTypeColor")
    End Get
    Set(ByVal value As String)
      SetRowValue(Of String)("DispoTypeColor", value)
    End Set
  End Property

  ''' <summary>
  ''' Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=5>
  ''' </summary>
  <DisplayName("Speicherungsdatum")>
  <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=5>")>
  <Display(Name:="Speicherungsdatum", Description:="Date saved", ShortName:="Speicherungsdatum", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited() As DateTime
    Get
      ' 1 January 1900 is returned for a missing date, so callers never get Nothing; treat that
      ' date as "never saved".
      Return GetRowValue(Of DateTime)("DateEdited", New DateTime(1900, 1, 1))
    End Get
  End Property

  ''' <summary>
  ''' Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=6>
  ''' </summary>
  <DisplayName("Benutzer")>
  <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=6>")>
  <Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
  <Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited() As String
    Get
      ' "sys" is returned when no user is recorded.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ''' <summary>
  ''' The second attribute argument is False, so using this property gives a compiler warning, not
  ''' an error. It returns exactly the same object as Manager.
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
  ''' Returns the row object itself, so a binding path or grid column can reach the whole entity,
  ''' not just one field.
  ''' </summary>
  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself As DispoOrderTypesDef
    Get
      Return Me
    End Get
  End Property

End Class

''' <summary>
''' Tabelle: <b>tblDispoOrderTypesDef</b>. <br></br>
''' Table ith relation to Dispo Order Types for defining the color per dashboard like Mulde stellen, Transport, etc.
''' </summary>
<DisplayName("Dispoordertypendefinition")>
<System.ComponentModel.Description("Tabelle: tblDispoOrderTypesDef. Table ith relation to Dispo Order Types for defining the color per dashboard like Mulde stellen, Transport, etc.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDispoOrderTypesDef", DataTableName:="DispoOrderTypesDef", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class DispoOrderTypesDefs
  Inherits Table(Of DispoOrderTypesDef, DispositionManager)

#Region "C'tors inkl. Init"

  ''' <summary>
  ''' Only code inside this assembly can create these collections, normally through the
  ''' DispositionManager.
  ''' </summary>
  Friend Sub New(ByVal manager As DispositionManager)
    MyBase.New(manager)
  End Sub

  ''' <summary>
  ''' The noLoadData flag is passed through to the base constructor unchanged.
  ''' </summary>
  Friend Sub New(ByVal manager As DispositionManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String, ByVal sort As String)
    ' Filter-based overloads pass Nothing for the list delegate, so the rows come from the filter
    ' expression and not from a supplied list.
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal filterExpression As String)
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoOrderTypesDef)), ByVal sort As String, ByVal sourceList As DispoOrderTypesDefs)
    ' Builds the collection from the getList delegate, with sourceList passed along to the base
    ' constructor.
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal getList As Func(Of IEnumerable(Of DispoOrderTypesDef)), ByVal sourceList As DispoOrderTypesDefs)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

  Friend Sub New(ByVal manager As DispositionManager, ByVal dispoOrderType As DispoOrderType)
    ' The filter is built by concatenating text, for example "([OrderTypeKey] = '<guid>')". A
    ' Nothing dispoOrderType throws at .Key before the base constructor runs.
    MyBase.New(manager, Nothing, "([OrderTypeKey] = '" & dispoOrderType.Key.ToString & "')", "")
    ' Registers the order type as parent, which is what makes InsertItemCore stamp its key on new
    ' items.
    Me.SetParentObj("OrderType", dispoOrderType)
  End Sub

  Friend ReadOnly Property OrderType As DispoOrderType
    Get
      ' Nothing when the collection was not built from a DispoOrderType, and then InsertItemCore
      ' leaves items unchanged.
      Return Me.GetParentObj(Of DispoOrderType)("OrderType")
    End Get
  End Property

#End Region

  <System.Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property DispositionManager() As DispositionManager
    Get
      ' Gives a compiler warning because of the Obsolete attribute with False; it returns the same
      ' object as Manager.
      Return Me.Manager
    End Get
  End Property

  ''' <summary>
  ''' Shadows hides the base ItemByPk, so callers that use a base-typed reference do not reach this
  ''' method.
  ''' </summary>
  Public Shadows Function ItemByPk(ByVal key As Guid) As DispoOrderTypesDef
    ' An empty collection returns Nothing without building the query.
    If MyBase.Count <= 0 Then Return Nothing
    ' Linear scan. Object.Equals on boxed Guids compares their values, so equal keys from
    ' different instances still match. If keys repeat, the first match wins; if none match, the
    ' result is Nothing.
    Return (From itm In Me Where Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

  ''' <summary>
  ''' Keeps every row inserted into a per-type collection tied to that type, even if its
  ''' OrderTypeKey was empty or different before.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As DispoOrderTypesDef)
    If Not item Is Nothing AndAlso Not Me.OrderType Is Nothing Then
      ' The key is set before the base insert, so the item already carries its parent key when it
      ' joins the list.
      item.OrderTypeKey = Me.OrderType.Key
    End If
    MyBase.InsertItemCore(index, item)
  End Sub

End Class
