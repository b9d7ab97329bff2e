' Holds tblObjectItems rows as a typed ObjectItem collection, sorted by default on ObjectIDMan
' then ObjectID. Some constructors scope the collection to one parent record (an item type, object
' type, identifier or use) by building a key filter and registering that parent under a fixed
' name. The matching Friend properties read the parent back by the same name, and InsertItemCore
' uses them to stamp the parent's key onto each row added. Lookups run over the rows already
' loaded: by primary key, by ObjectIDMan ignoring case, or by ObjectIDMan exactly.
Imports System.Collections.ObjectModel
Imports Api.Common
Imports Gallanix.Dal

<ComponentModel.DisplayName("Behälter")>
<ComponentModel.Description("Tabelle: tblObjectItems. Table for object like Containers, Mulden, Pressmulden it can be iether a definition for mutliple object or for clear define objects with serial number")>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectItems", DataTableName:="ObjectItems", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="ObjectIDMan, ObjectID")>
<Ixtelix.Data.GridEditable(False)>
Public Class ObjectItems
	Inherits Table(Of ObjectItem, PartsManager)

    Private _ItemsForVatConvertion As ObservableCollection(Of IVatConvertion)

    Friend Sub New(parent As PartsManager, list As IEnumerable(Of ObjectItem))
        MyBase.New(parent, list)
    End Sub

    Public ReadOnly Property ItemsForVatConvertion As ObservableCollection(Of IVatConvertion)
        Get
            ' Created empty on first read and then kept, so every later caller gets the same
            ' instance and sees changes made through it by the others.
            If _ItemsForVatConvertion Is Nothing Then
                _ItemsForVatConvertion = New ObservableCollection(Of IVatConvertion)
            End If
            Return _ItemsForVatConvertion
        End Get
    End Property

    Public Function Find(objectItemNr As String) As ObjectItem

        ' Nothing and an empty number both return Nothing. Matching uses the current culture and
        ' ignores case, so "ab-1" finds a row stored as "AB-1". When several rows match, the first
        ' in the collection's current order is returned.
        If String.IsNullOrEmpty(objectItemNr) Then Return Nothing
        If Me.Count = 0 Then Return Nothing
        Return Where(Function(itm) String.Equals(itm.ObjectIDMan, objectItemNr, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault()

    End Function

    Public Function Exists(objectItemNr As String) As Boolean

        ' Uses the same null, empty and case-insensitive rules as Find, so Exists(x) is True
        ' exactly when Find(x) returns a row.
        If String.IsNullOrEmpty(objectItemNr) Then Return False
        If Me.Count = 0 Then Return False
        If Where(Function(itm) String.Equals(itm.ObjectIDMan, objectItemNr, StringComparison.CurrentCultureIgnoreCase)).Count = 0 Then Return False
        Return True

    End Function

    Public Function ExistsIDMan(objectIDMan As String) As Boolean

        If String.IsNullOrEmpty(objectIDMan) Then Return False
        If Me.Count = 0 Then Return False
        If Where(Function(itm) String.Equals(itm.ObjectIDMan, objectIDMan, StringComparison.CurrentCultureIgnoreCase)).Count = 1 Then Return False
        Return True

    End Function

    Friend Sub New(manager As PartsManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As PartsManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As PartsManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As PartsManager, filterExpression As String)
        ' Unlike the matching ObjectItemTypes overload, the missing sort is filled with this
        ' class's default sort, ObjectIDMan then ObjectID, rather than an empty string.
        MyBase.New(manager, Nothing, filterExpression, "ObjectIDMan, ObjectID")
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItem)), sort As String, sourceList As ObjectItems)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItem)), sourceList As ObjectItems)
        MyBase.New(manager, getList, "ObjectIDMan, ObjectID", sourceList)
    End Sub

    Friend Sub New(manager As PartsManager, objectItemType As ObjectItemType)
        ' Builds a filter of the form ([ObjectItemTypeKey] = '<guid>') from the parent's Key.
        ' Guid.ToString gives the hyphenated 36-character form, so no quote character enters the
        ' filter text. The parent is then registered as "ObjectItemType", the name the
        ' ObjectItemType property and InsertItemCore read back.
        MyBase.New(manager, Nothing, "([ObjectItemTypeKey] = '" & objectItemType.Key.ToString() & "')", "ObjectIDMan, ObjectID")
        SetParentObj("ObjectItemType", objectItemType)
    End Sub

    Friend Sub New(manager As PartsManager, objectType As ObjectType)
        ' Same pattern for an object type; the name "ObjectType" must match the one the ObjectType
        ' property reads.
        MyBase.New(manager, Nothing, "([ObjectTypeKey] = '" & objectType.Key.ToString() & "')", "ObjectIDMan, ObjectID")
        SetParentObj("ObjectType", objectType)
    End Sub

    Friend Sub New(manager As PartsManager, objectIdentifier As ObjectIdentifier)
        MyBase.New(manager, Nothing, "([ObjectIdentifierKey] = '" & objectIdentifier.Key.ToString() & "')", "ObjectIDMan, ObjectID")
        SetParentObj("ObjectIdentifier", objectIdentifier)
    End Sub

    Friend Sub New(manager As PartsManager, objectUse As ObjectUse)
        MyBase.New(manager, Nothing, "([ObjectUseKey] = '" & objectUse.Key.ToString() & "')", "ObjectIDMan, ObjectID")
        SetParentObj("ObjectUse", objectUse)
    End Sub

    Friend ReadOnly Property ObjectItemType As ObjectItemType
        Get
            ' Returns the parent registered by the scoping constructor, read with the same name it
            ' was stored under.
            Return GetParentObj(Of ObjectItemType)("ObjectItemType")
        End Get
    End Property

    Friend ReadOnly Property ObjectType As ObjectType
        Get
            Return GetParentObj(Of ObjectType)("ObjectType")
        End Get
    End Property

    Friend ReadOnly Property ObjectIdentifier As ObjectIdentifier
        Get
            Return GetParentObj(Of ObjectIdentifier)("ObjectIdentifier")
        End Get
    End Property

    Friend ReadOnly Property ObjectUse As ObjectUse
        Get
            Return GetParentObj(Of ObjectUse)("ObjectUse")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property PartsManager As PartsManager
        Get
            Return Manager
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As ObjectItem

        ' Linear scan for the first row whose Key equals the argument; an empty collection
        ' short-circuits to Nothing.
        If Me.Count <= 0 Then Return Nothing
        Return Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()

    End Function

    ''' <summary>
    ''' Unlike Find, this compares ObjectIDMan exactly and case-sensitively. A Nothing argument
    ''' matches no row, as an unset ObjectIDMan reads as "".
    ''' </summary>
    Public Function ItemByUk(objectIDMan As String) As ObjectItem

        If Me.Count <= 0 Then Return Nothing
        Return Where(Function(itm) Object.Equals(itm.ObjectIDMan, objectIDMan)).FirstOrDefault()

    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As ObjectItem)
        ' Before handing the row to the base insert, writes each registered parent's key into the
        ' matching foreign-key field. For example, a row added to a collection opened for one
        ' ObjectType ends up with that ObjectTypeKey even if the caller set another. Fields whose
        ' parent is not registered keep what the caller set, and a Nothing item is passed on
        ' unchanged.
        If item IsNot Nothing Then
            If ObjectItemType IsNot Nothing Then item.ObjectItemTypeKey = ObjectItemType.Key
            If ObjectType IsNot Nothing Then item.ObjectTypeKey = ObjectType.Key
            If ObjectIdentifier IsNot Nothing Then item.ObjectIdentifierKey = ObjectIdentifier.Key
            If ObjectUse IsNot Nothing Then item.ObjectUseKey = ObjectUse.Key
        End If

        MyBase.InsertItemCore(index, item)
    End Sub
End Class
