' Holds tblObjectItemsToParts link rows as a typed collection for a PartsManager. Two constructors
' narrow it to the links of one Part or one ObjectItem with a key filter and register that parent
' by name. The Part and ObjectItem properties read the parent back, and InsertItemCore uses them
' to set the foreign key of each row added. Overloads without a sort pass an empty string.
Imports Gallanix.Dal
<ComponentModel.DisplayName("Table for n parts to 1 object")>
<ComponentModel.Description("Tabelle: tblObjectItemsToParts. Tabel for 1 to part by objext as a default proposal used at places where objcts are used")>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectItemsToParts", DataTableName:="ObjectItemsToParts", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectItemsToParts
	Inherits Table(Of ObjectItemsToPart, PartsManager)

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
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItemsToPart)), sort As String, sourceList As ObjectItemsToParts)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItemsToPart)), sourceList As ObjectItemsToParts)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    Friend Sub New(manager As PartsManager, part As Part)
        ' The filter text is built from the part's Guid, as ([PartKey] = '<guid>'); the name
        ' "Part" must match the one the Part property reads.
        MyBase.New(manager, Nothing, "([PartKey] = '" & part.Key.ToString() & "')", "")
        SetParentObj("Part", part)
    End Sub

    Friend Sub New(manager As PartsManager, objectItem As ObjectItem)
        MyBase.New(manager, Nothing, "([ObjectItemKey] = '" & objectItem.Key.ToString() & "')", "")
        SetParentObj("ObjectItem", objectItem)
    End Sub

    Friend ReadOnly Property Part As Part
        Get
            Return GetParentObj(Of Part)("Part")
        End Get
    End Property

    Friend ReadOnly Property ObjectItem As ObjectItem
        Get
            Return GetParentObj(Of ObjectItem)("ObjectItem")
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

    Public Function ItemByPk(key As Guid) As ObjectItemsToPart

        ' First row with the given Key in a linear scan; Nothing when the collection is empty or
        ' no key matches.
        If Me.Count <= 0 Then Return Nothing
        Return Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()

    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As ObjectItemsToPart)
        ' A link added to a collection opened for a Part gets that PartKey, and one opened for an
        ' ObjectItem gets that ObjectItemKey, overwriting whatever the caller set. With no
        ' registered parent the keys stay untouched.
        If item IsNot Nothing Then
            If Part IsNot Nothing Then item.PartKey = Part.Key
            If ObjectItem IsNot Nothing Then item.ObjectItemKey = ObjectItem.Key
        End If

        MyBase.InsertItemCore(index, item)
    End Sub

End Class
