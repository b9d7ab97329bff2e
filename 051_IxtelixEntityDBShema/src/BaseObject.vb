Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Xml.Serialization

Imports Ixtelix.Core

''' <summary>
''' Basisklasse aller Objekte der Schema-Definition (Version, Tabelle, Spalte, Relation, ...).
''' Die Werte liegen in einer Liste nach Namen; Änderungen werden gemeldet, sobald das Objekt
''' einer Sammlung angehört.
''' </summary>
<Serializable()>
Public MustInherit Class BaseObject
  Inherits EditableObjectExtended
  Implements INotifyPropertyChanged, IEditableObject

  Private _data As New Dictionary(Of String, Object)
  Private _original As Dictionary(Of String, Object)
  Private _editBackup As Dictionary(Of String, Object)
  <NonSerialized()> Private _relObjects As New Dictionary(Of String, Object)
  <NonSerialized()> Private _references As New HashSet(Of String)
  <NonSerialized()> Private _errorMsgs As New ErrorMsgDictionary

  ''' <summary>
  ''' Die Sammlung, der das Objekt angehört (Nothing, solange es keiner angehört).
  ''' </summary>
  <NonSerialized()> Friend Parent As IList

  <XmlAttribute()>
  <Browsable(False)>
  Public Property Id As Guid
    Get
      ' Ein neues Objekt bekommt beim ersten Zugriff seine Id; gelesene Objekte behalten ihre.
      If GetData(Of Guid)("Id") = Guid.Empty Then _data("Id") = Guid.NewGuid()
      Return GetData(Of Guid)("Id")
    End Get
    Set(value As Guid)
      SetData(Of Guid)("Id", value)
    End Set
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property Index As Integer
    Get
      Return If(Parent Is Nothing, -1, Parent.IndexOf(Me))
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property ErrorMsgs As ErrorMsgDictionary
    Get
      Return _errorMsgs
    End Get
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property HasErrors As Boolean
    Get
      Return _errorMsgs.Count > 0
    End Get
  End Property

  Protected Function GetData(Of T)(name As String, Optional defaultValue As T = Nothing) As T
    Dim value As Object = Nothing
    If _data.TryGetValue(name, value) AndAlso value IsNot Nothing Then Return DirectCast(value, T)
    Return defaultValue
  End Function

  Protected Sub SetData(Of T)(name As String, value As T)
    Dim oldValue As Object = Nothing
    _data.TryGetValue(name, oldValue)
    If Object.Equals(oldValue, value) Then Exit Sub
    ' Der Stand vor der ersten Änderung wird für RejectChanges behalten.
    If Parent IsNot Nothing AndAlso Not HasChanges Then _original = New Dictionary(Of String, Object)(_data)
    _data(name) = value
    ' Solange das Objekt keiner Sammlung angehört (z.B. beim Einlesen der Datei), gilt es als
    ' unverändert.
    If Parent IsNot Nothing Then SetHasChanges()
    OnPropertyChanged(name)
  End Sub

  Protected Function GetRelObject(Of T)(name As String) As T
    Dim value As Object = Nothing
    If _relObjects.TryGetValue(name, value) Then Return DirectCast(value, T)
    Return Nothing
  End Function

  ''' <summary>
  ''' Legt ein abhängiges Objekt ab. Ein Verweis (isReference) gehört nicht zu diesem Objekt und
  ''' übernimmt oder verwirft dessen Änderungen nicht mit.
  ''' </summary>
  Protected Sub SetRelObject(Of T)(name As String, value As T, Optional isReference As Boolean = False)
    _relObjects(name) = value
    If isReference Then _references.Add(name) Else _references.Remove(name)
  End Sub

  Public Function Validate() As Boolean
    _errorMsgs.Clear()
    Return Validating() AndAlso Not HasErrors
  End Function

  Protected Overridable Function Validating() As Boolean
    Return True
  End Function

  Protected Sub SetColumnError(errMsg As String, columnName As String)
    _errorMsgs(columnName) = New ErrorMsg(Me.GetType, TypeDescriptor.GetProperties(Me).Find(columnName, False), errMsg)
  End Sub

  ''' <summary>
  ''' Liefert je Texteigenschaft, die den Suchtext enthält (ohne Gross-/Kleinschreibung), einen
  ''' Treffer.
  ''' </summary>
  Public Overridable Function Search(searchText As String) As ReadOnlyCollection(Of SearchResult)
    Dim result As New List(Of SearchResult)
    If Not String.IsNullOrEmpty(searchText) Then
      For Each prop As PropertyDescriptor In TypeDescriptor.GetProperties(Me)
        If prop.PropertyType Is GetType(String) AndAlso prop.IsBrowsable Then
          Dim text As String = TryCast(prop.GetValue(Me), String)
          If text IsNot Nothing AndAlso text.IndexOf(searchText, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
            result.Add(New SearchResult(Me, prop.Name, text))
          End If
        End If
      Next
    End If
    Return New ReadOnlyCollection(Of SearchResult)(result)
  End Function

  Public Overrides Sub AcceptChanges()
    _original = Nothing
    ForEachOwnedObject(Sub(obj) obj.AcceptChanges())
    MyBase.AcceptChanges()
  End Sub

  Public Overrides Sub RejectChanges()
    If _original IsNot Nothing Then
      _data = _original
      _original = Nothing
    End If
    ForEachOwnedObject(Sub(obj) obj.RejectChanges())
    MyBase.RejectChanges()
  End Sub

  Private Sub ForEachOwnedObject(action As Action(Of INotifyChangesCommitted))
    For Each kvp In _relObjects.ToList()
      Dim obj = TryCast(kvp.Value, INotifyChangesCommitted)
      If obj IsNot Nothing AndAlso Not _references.Contains(kvp.Key) Then action(obj)
    Next
  End Sub

  Public Sub BeginEdit() Implements IEditableObject.BeginEdit
    _editBackup = New Dictionary(Of String, Object)(_data)
  End Sub

  Public Sub CancelEdit() Implements IEditableObject.CancelEdit
    If _editBackup IsNot Nothing Then _data = _editBackup
    _editBackup = Nothing
  End Sub

  ''' <summary>
  ''' Schliesst die Bearbeitung ab und prüft das Objekt; die Fehler stehen danach in ErrorMsgs.
  ''' </summary>
  Public Sub EndEdit() Implements IEditableObject.EndEdit
    _editBackup = Nothing
    Validate()
  End Sub

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Protected Overridable Sub OnPropertyChanged(propertyName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub

End Class

''' <summary>
''' Sammlung von Schema-Objekten; ein eingefügtes Objekt gehört danach dieser Sammlung.
''' </summary>
<Serializable()>
Public MustInherit Class BaseObjects(Of T As BaseObject)
  Inherits EditableObjectsExtended(Of T)

  Protected Sub New()
    MyBase.New()
  End Sub

  Public Overridable ReadOnly Property ItemById(id As Guid) As T
    Get
      Return Me.FirstOrDefault(Function(itm) itm IsNot Nothing AndAlso itm.Id = id)
    End Get
  End Property

  ''' <summary>
  ''' Sammlungen, die nur Objekte anderer Sammlungen zusammenstellen (z.B. die Relationen einer
  ''' Primärschlüssel-Tabelle), werden nicht deren Besitzer.
  ''' </summary>
  Protected Overridable ReadOnly Property OwnsItems As Boolean
    Get
      Return True
    End Get
  End Property

  Protected Overrides Sub InsertItem(index As Integer, item As T)
    If item IsNot Nothing AndAlso item.Parent Is Nothing AndAlso OwnsItems Then item.Parent = Me
    MyBase.InsertItem(index, item)
  End Sub

  Protected Overrides Sub RemoveItem(index As Integer)
    Dim item As T = Me(index)
    If item IsNot Nothing AndAlso item.Parent Is Me Then item.Parent = Nothing
    MyBase.RemoveItem(index)
  End Sub

  Protected Overrides Sub ClearItems()
    For Each item As T In Me
      If item IsNot Nothing AndAlso item.Parent Is Me Then item.Parent = Nothing
    Next
    MyBase.ClearItems()
  End Sub

End Class

''' <summary>
''' Ein Treffer der Suche: das Objekt, die Eigenschaft und ihr Text.
''' </summary>
Public Class SearchResult

  Public Sub New(item As BaseObject, propertyName As String, text As String)
    Me.Item = item
    Me.PropertyName = propertyName
    Me.Text = text
  End Sub

  Public ReadOnly Property Item As BaseObject
  Public ReadOnly Property PropertyName As String
  Public ReadOnly Property Text As String

End Class
