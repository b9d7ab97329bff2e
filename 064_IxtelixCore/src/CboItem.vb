Imports System.ComponentModel

''' <summary>
''' Combobox-Item
''' </summary>
Public Class CboItem

    ''' <summary>
    ''' The selected payload; CboItems.ItemByValue matches it with Object.Equals, so a boxed enum
    ''' constant does not match its underlying integer.
    ''' </summary>
    Private _value As Object
    Private _name As String
    ''' <summary>
    ''' Dependent choices for this entry; set only by the three-argument constructor.
    ''' </summary>
    Private _subList As CboItems

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As String, ByVal name As String)
        _value = value
        _name = name
    End Sub

    Public Sub New(ByVal value As Object, ByVal name As String)
        _value = value
        _name = name
    End Sub

    Public Sub New(ByVal value As Object, ByVal name As String, ByVal subList As CboItems)
        _value = value
        _name = name
        _subList = subList
    End Sub

    Public Property Value() As Object
        Get
            Return _value
        End Get
        Set(ByVal value As Object)
            _value = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public ReadOnly Property SubList() As CboItems
        Get
            Return _subList
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return If(Name Is Nothing, "", Name)
    End Function
End Class

''' <summary>
''' Liste von Combobox-Items
''' </summary>
Public Class CboItems
    Inherits CustomBindingList(Of CboItem)

    ''' <summary>
    ''' Source for the IComboBoxSource path; Nothing for enum-built and array-built lists.
    ''' </summary>
    Private _bindingList As IEnumerable
    ''' <summary>
    ''' Same object as _bindingList when it implements IBindingList; as a WithEvents field,
    ''' assigning Nothing to it unhooks BindingList_ListChanged.
    ''' </summary>
    Private WithEvents _bindingChangeSource As IBindingList
    ''' <summary>
    ''' Source of each entry's SubList; it is enumerated again on every fill.
    ''' </summary>
    Private _dependList As IEnumerable
    Private _enumType As Type
    ''' <summary>
    ''' Composite format for enum labels, given the field name as {0}, the Description or field name
    ''' as {1}, and the DisplayName or field name as {2}.
    ''' </summary>
    Private _enumFormat As String = "{1}"
    Private _enumList As CboItem()
    Private _excludeDefaultValue As Boolean = False
    ''' <summary>
    ''' Value and text of an optional leading entry; the entry is added only when emptyText is
    ''' non-empty.
    ''' </summary>
    Protected emptyValue As Object = Nothing
    Protected emptyText As String = ""
    ''' <summary>
    ''' Shared by every CboItems instance and subclass, so while any of them is filling, change
    ''' events on all of them are ignored.
    ''' </summary>
    Protected Shared noRaiseEvents As Boolean

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ Enumeration
    ''' </summary>
    Public Sub New(ByVal enumType As System.Type)
        MyBase.New()
        If enumType Is Nothing Then Throw New ArgumentNullException("enumType")
        If enumType.BaseType IsNot GetType([Enum]) Then Throw New ArgumentException("Es wurde kein Enum-Typ übergeben.", "enumType")
        Me._enumType = enumType
        FillList()
    End Sub

    ''' <summary>
    ''' Also drops the first non-special field; for an enum None, Red, Green only Red and Green are
    ''' listed.
    ''' </summary>
    Public Sub New(ByVal enumType As System.Type, excludeDefaultValue As Boolean)
        MyBase.New()
        If enumType Is Nothing Then Throw New ArgumentNullException("enumType")
        If enumType.BaseType IsNot GetType([Enum]) Then Throw New ArgumentException("Es wurde kein Enum-Typ übergeben.", "enumType")
        Me._enumType = enumType
        Me._excludeDefaultValue = excludeDefaultValue
        FillList()
    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ IComboboxSource
    ''' </summary>
    Public Sub New(ByVal list As IEnumerable)
        MyBase.New()
        SetBindingList(list)
        Me.emptyValue = Nothing
        Me.emptyText = Nothing
        FillList()
    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ IComboboxSource
    ''' </summary>
    Public Sub New(ByVal list As IEnumerable, ByVal emptyValue As Object, ByVal emptyText As String)
        MyBase.New()
        SetBindingList(list)
        Me.emptyValue = emptyValue
        Me.emptyText = emptyText
        FillList()
    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ IComboboxSource
    ''' </summary>
    Public Sub New(ByVal list As IEnumerable, ByVal dependList As IEnumerable)
        MyBase.New()
        SetBindingList(list)
        ' emptyText keeps its field default "", so no leading empty entry is added.
        Me._dependList = dependList
        FillList()
    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ IComboboxSource
    ''' </summary>
    Public Sub New(ByVal list As IEnumerable, ByVal dependList As IEnumerable, ByVal emptyValue As Object, ByVal emptyText As String)
        MyBase.New()
        SetBindingList(list)
        Me._dependList = dependList
        Me.emptyValue = emptyValue
        Me.emptyText = emptyText
        FillList()
    End Sub

    ''' <summary>
    ''' erstellt ein CboItems-Objekt vom Typ CboItem
    ''' </summary>
    Private Sub New(ByVal list As CboItem())
        MyBase.New()
        ' Used by FillListCore to build the empty entry's one-item sublist.
        Me._enumList = list
        FillList()
    End Sub

    <System.ComponentModel.Category("Layout")> _
    <System.ComponentModel.Description("Format of checkbox or radiobutton label. Use {0} for name of field and {1} for its description (added by DescriptionAttribute) or {2} for its DisplayName (added by DisplayNameAttribute).")> _
    <System.ComponentModel.DefaultValue("{1}")> _
    Public Property EnumLabelFormat() As String
        Get
            Return _enumFormat
        End Get
        Set(value As String)
            _enumFormat = value
        End Set
    End Property


    ''' <summary>
    ''' Default property: returns the first entry whose Value matches under Object.Equals, which
    ''' accepts Nothing on either side, or Nothing when none matches.
    ''' </summary>
    Default Public Overloads ReadOnly Property ItemByValue(ByVal item As Object) As Object
        Get
            Return (From itm In Me Where Equals(itm.Value, item)).FirstOrDefault
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds from the stored source; needed for sources without IBindingList, whose changes
    ''' raise no event.
    ''' </summary>
    Public Sub Refresh()

        FillList()

    End Sub

    Private Sub FillList()
        ' Restoring the saved value rather than False keeps the flag set while nested sublist
        ' constructors run their own FillList inside this one.
        Dim oldRaiseEventsState As Boolean = noRaiseEvents
        noRaiseEvents = True
        Try
            FillListCore()
        Finally
            noRaiseEvents = oldRaiseEventsState
        End Try
    End Sub

    Private Sub FillListCore()

        Dim item As CboItem
        ' A local copy, so Refresh keeps the setting; each branch clears it after the first
        ' candidate, so only that one is skipped.
        Dim exclDefValue As Boolean = _excludeDefaultValue

        If _enumType IsNot Nothing Then
            Me.Clear()
            ' For an enum, GetFields returns the constants plus the instance field value__, which
            ' carries the special-name flag and is skipped.
            For Each field In _enumType.GetFields
                If Not field.IsSpecialName Then
                    If Not exclDefValue Then
                        Dim attr As Object() = field.GetCustomAttributes(GetType(ComponentModel.BrowsableAttribute), False)
                        ' Browsable(False) fields are hidden, but this check only runs once the
                        ' exclusion is used, so a hidden first field is still the one skipped.
                        If attr.Length > 0 AndAlso Not DirectCast(attr(0), ComponentModel.BrowsableAttribute).Browsable Then Continue For

                        Dim descr As String = ""
                        attr = field.GetCustomAttributes(GetType(ComponentModel.DescriptionAttribute), False)
                        If attr.Length > 0 Then
                            descr = DirectCast(attr(0), ComponentModel.DescriptionAttribute).Description
                        Else
                            descr = field.Name
                        End If
                        Dim displayname As String = ""
                        attr = field.GetCustomAttributes(GetType(ComponentModel.DisplayNameAttribute), False)
                        If attr.Length > 0 Then
                            displayname = DirectCast(attr(0), ComponentModel.DisplayNameAttribute).DisplayName
                        Else
                            displayname = field.Name
                        End If
                        ' Example: "{0} - {1}" on field Red with Description "Dark red" gives "Red
                        ' - Dark red"; without attributes, {1} and {2} repeat the field name.
                        Dim name As String = String.Format(_enumFormat, field.Name, descr, displayname)

                        ' GetValue ignores its argument for static fields and returns the boxed
                        ' enum constant, so Value has the enum type.
                        Me.Add(New CboItem(field.GetValue(0), name))
                    End If
                    exclDefValue = False
                End If
            Next
        End If

        If _bindingList IsNot Nothing Then
            Dim dependItems As CboItems = Nothing
            Dim cboItmm As IComboBoxSource
            For Each oldItem As CboItem In Me
                ' Assigning Nothing to the WithEvents field unhooks each old sublist from the
                ' depend list before the entries are dropped.
                If oldItem.SubList IsNot Nothing Then oldItem.SubList._bindingChangeSource = Nothing
            Next
            Me.Clear()
            If emptyText IsNot Nothing AndAlso Not String.IsNullOrEmpty(emptyText) Then
                If _dependList IsNot Nothing Then
                    ' An empty depend list still gives the empty entry a sublist, holding only one
                    ' copy of the empty entry.
                    If Not _dependList.Cast(Of Object)().Any() Then
                        dependItems = New CboItems(New CboItem() {New CboItem(emptyValue, emptyText)})
                    End If
                End If
                ' If dependList is Nothing or has elements, dependItems is still Nothing here, so
                ' the empty entry gets no SubList.
                Me.Add(New CboItem(emptyValue, emptyText, dependItems))
            End If
            For Each currentItem In _bindingList
                ' Nothing elements are skipped before exclDefValue is cleared, so the exclusion
                ' applies to the first non-Nothing element.
                If currentItem Is Nothing Then Continue For
                If _dependList IsNot Nothing Then
                    If _dependList.Cast(Of Object)().Any Then
                        ' Each entry gets its own CboItems over dependList; with an empty
                        ' dependList, entries reuse whatever the empty-entry step left in
                        ' dependItems.
                        dependItems = New CboItems(_dependList, emptyValue, emptyText)
                    End If
                End If
                ' Throws InvalidCastException for an element that does not implement
                ' IComboBoxSource.
                cboItmm = DirectCast(currentItem, IComboBoxSource)
                If Not exclDefValue Then
                    item = New CboItem(cboItmm.CboValueMember, cboItmm.CboDisplayMember, dependItems)
                    Me.Add(item)
                End If
                exclDefValue = False
            Next
        End If

        If _enumList IsNot Nothing Then
            ' Only Value and Name are copied; SubLists of the given items are not carried over.
            Me.Clear()
            Dim value As Object
            For Each itm In _enumList
                value = itm.Value
                If Not exclDefValue Then
                    item = New CboItem(value, itm.Name)
                    Me.Add(item)
                End If
                exclDefValue = False
            Next
        End If
    End Sub

    Private Sub SetBindingList(ByVal list As IEnumerable)
        _bindingList = list
        ' TryCast leaves the change source Nothing for plain sequences, which then change only
        ' through Refresh.
        _bindingChangeSource = TryCast(list, IBindingList)
    End Sub

    Private Sub BindingList_ListChanged(sender As Object, e As ComponentModel.ListChangedEventArgs) Handles _bindingChangeSource.ListChanged
        If noRaiseEvents Then Exit Sub
        Select Case e.ListChangedType
            ' Each of these rebuilds the whole list; ItemMoved and the property-descriptor change
            ' types are ignored.
            Case ListChangedType.Reset, ListChangedType.ItemAdded, ListChangedType.ItemDeleted, ListChangedType.ItemChanged
                FillList()
        End Select
    End Sub


End Class

''' <summary>
''' Generic Combobox-Items-Container
''' </summary>
''' <typeparam name="T"></typeparam>
Public Class CboItems(Of T)
    Inherits CboItems

    Private WithEvents _list As ObjectModel.ObservableCollection(Of T)

    Public Sub New(ByVal list As ObjectModel.ObservableCollection(Of T), ByVal emptyValue As Object, ByVal emptyText As String)
        MyBase.New()
        Me._list = list
        Me.emptyValue = emptyValue
        Me.emptyText = emptyText
        FillList()
    End Sub

    ''' <summary>
    ''' Separate from the private base FillList, but guards the shared flag the same way.
    ''' </summary>
    Private Sub FillList()
        Dim oldRaiseEventsState As Boolean = CboItems.noRaiseEvents
        CboItems.noRaiseEvents = True
        Try
            If _list IsNot Nothing Then
                Dim cboItmm As IComboBoxSource
                Dim dependItems As CboItems = Nothing
                Dim item As CboItem
                Me.Clear()
                If Me.emptyText IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.emptyText) Then
                    ' dependItems is never assigned in this method, so no entry gets a SubList.
                    Me.Add(New CboItem(Me.emptyValue, Me.emptyText, dependItems))
                End If
                For i As Integer = 0 To _list.Count - 1
                    ' Converting through Object lets any T be checked against IComboBoxSource at
                    ' run time; an element that does not implement it throws InvalidCastException.
                    cboItmm = DirectCast(CObj(_list(i)), IComboBoxSource)
                    item = New CboItem(cboItmm.CboValueMember, cboItmm.CboDisplayMember, dependItems)
                    Me.Add(item)
                Next
            End If
        Finally
            CboItems.noRaiseEvents = oldRaiseEventsState
        End Try
    End Sub

    Private Sub _list_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _list.CollectionChanged
        If CboItems.noRaiseEvents Then Exit Sub
        Select Case e.Action
            ' All five collection actions trigger a full rebuild; the details in e are not used.
            Case Specialized.NotifyCollectionChangedAction.Add, Specialized.NotifyCollectionChangedAction.Remove, Specialized.NotifyCollectionChangedAction.Reset, Specialized.NotifyCollectionChangedAction.Replace, Specialized.NotifyCollectionChangedAction.Move
                FillList()
        End Select
    End Sub

End Class
