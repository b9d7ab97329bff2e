' Holds the collection of PartPlace rows from tblPartsPlaces on top of the generic Table base,
' owned by a PartsManager. The Friend constructors only forward to the base. They pass either a
' filter and sort, a no-load flag, or a delegate that supplies the items together with a source
' list, and they default the sort to an empty string. ItemByPk searches the items already held in
' memory.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports Gallanix.Dal
<DisplayName("Lagerorte")> _
<Description("Tabelle: tblPartsPlaces. Partsplace (Place of stock)")> _
<Ixtelix.Data.GridEditable(True)> _
<EntityClassMetadata(TableName:="tblPartsPlaces", _
                     DataTableName:="PartsPlaces", _
                     ConflictOption:=System.Data.ConflictOption.OverwriteChanges, _
                     FilteringOnServer:=True)> _
Public Class PartPlaces
  Inherits Table(Of PartPlace, PartsManager)

  Friend Sub New(ByVal manager As PartsManager)
    MyBase.New(manager)
  End Sub
  Friend Sub New(ByVal manager As PartsManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub
  Friend Sub New(ByVal manager As PartsManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub
  Friend Sub New(ByVal manager As PartsManager, ByVal filterExpression As String)
    ' The sort defaults to "", so this list has no sort order of its own, unlike Parts, which
    ' defaults to PartNr.
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub


  Friend Sub New(ByVal manager As PartsManager, ByVal getList As Func(Of IEnumerable(Of PartPlace)), ByVal sort As String, ByVal sourceList As PartPlaces)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As PartsManager, ByVal getList As Func(Of IEnumerable(Of PartPlace)), ByVal sourceList As PartPlaces)
    MyBase.New(manager, getList, "", sourceList)
  End Sub

#Region "Collection "

  <Browsable(False)>
  <[ReadOnly](True)>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
          "Please use the ""Manager"" property from now on!", False)>
  Public ReadOnly Property PartsManager As PartsManager
    Get
      Return Manager
    End Get
  End Property

#End Region

  Public Function ItemByPk(key As System.Guid) As PartPlace
    ' An empty collection returns Nothing at once. Otherwise the first item whose Key equals the
    ' given Guid is returned, or Nothing when none matches.
    If Me.Count <= 0 Then
      Return Nothing
    End If
    Return Me.Where(Function(ByVal itm As PartPlace) Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

End Class
