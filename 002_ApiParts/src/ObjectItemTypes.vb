' Wraps the tblObjectItemTypes table as a typed collection of ObjectItemType rows tied to a
' PartsManager. The constructors only forward to the generic Table base. They choose between a
' full load, no load, a filter with or without a sort, or a delegate-supplied list. Where no sort
' is given, an empty string is passed. ItemByPk then searches whatever rows the collection
' currently holds.
Imports Gallanix.Dal
<ComponentModel.DisplayName("Behälterinhalt")> _
<ComponentModel.Description("Tabelle: tblObjectItemTypes. Basetable for Object like Einzelbehäter, Umleerer, Lose Ware, Dienstleistung, etc.")> _
<Ixtelix.Data.EntityClassMetadata(TableName:="tblObjectItemTypes", DataTableName:="ObjectItemTypes", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<Ixtelix.Data.GridEditable(True)>
Public Class ObjectitemTypes
	Inherits Table(Of ObjectItemType, PartsManager)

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

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItemType)), sort As String, sourceList As ObjectitemTypes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As PartsManager, getList As Func(Of IEnumerable(Of ObjectItemType)), sourceList As ObjectitemTypes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.[ReadOnly](True)>
    Public ReadOnly Property PartsManager As PartsManager
        Get
            Return Manager
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As ObjectItemType

        ' An empty collection returns Nothing without scanning. Otherwise the scan is linear over
        ' the loaded rows and the first row whose Key equals the argument wins, so a Guid that is
        ' not present also yields Nothing.
        If Me.Count <= 0 Then Return Nothing
        Return Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault

    End Function

End Class
