' Holds Part rows from tblParts in a Table list sorted by PartNr by default. Some constructors
' scope the list to one parent, a VeVaCode, PartGroup or PartPlace, by building a filter on the
' matching foreign column and storing the parent under a name. The parent-typed properties read
' that parent back, and InsertItemCore copies its key onto each inserted part so new rows match
' the filter. InsertItem also fills in a default activity range, and the Find and Exists methods
' search the in-memory items.
Imports Ixtelix.Data
Imports System.ComponentModel
Imports Gallanix.Dal

<DisplayName("Artikelstamm")> _
<Description("Tabelle: tblParts. Artikelstamm (Parts)")> _
<GridEditable(False)> _
<EntityClassMetadata(TableName:="tblParts", _
                    DataTableName:="Parts", _
                    ConflictOption:=System.Data.ConflictOption.OverwriteChanges, _
                    FilteringOnServer:=True, _
                    DefaultSort:="PartNr")> _
Public Class Parts
  Inherits Table(Of Part, PartsManager)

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
    MyBase.New(manager, Nothing, filterExpression, "PartNr")
  End Sub


  Friend Sub New(ByVal manager As PartsManager, ByVal getList As Func(Of IEnumerable(Of Part)), ByVal sort As String, ByVal sourceList As Parts)
    MyBase.New(manager, getList, sort, sourceList)
  End Sub

  Friend Sub New(ByVal manager As PartsManager, ByVal getList As Func(Of IEnumerable(Of Part)), ByVal sourceList As Parts)
    MyBase.New(manager, getList, "PartNr", sourceList)
  End Sub

  Friend Sub New(ByVal manager As PartsManager, VeVaCode As VeVaCode)
    ' Single quotes in the code are doubled before it goes into the filter string, so a code A'1
    ' yields ([VEVANr] = 'A''1'). A Nothing code leaves the quotes empty, because & treats Nothing
    ' as an empty string.
    MyBase.New(manager, Nothing, "([VEVANr] = '" & VeVaCode.Code?.Replace("'", "''") & "')", "PartNr")
    Me.SetParentObj("VEVA", VeVaCode)
  End Sub

  Friend Sub New(ByVal manager As PartsManager, PartGroup As PartGroup)
    ' Guid keys are embedded in their string form and need no escaping.
    MyBase.New(manager, Nothing, "([PartGrpKey] = '" & PartGroup.Key.ToString & "')", "PartNr")
    Me.SetParentObj("PartGrp", PartGroup)
  End Sub

  Friend Sub New(ByVal manager As PartsManager, PartPlace As PartPlace)
    MyBase.New(manager, Nothing, "([PartPlaceKey] = '" & PartPlace.Key.ToString & "')", "PartNr")
    Me.SetParentObj("PartPlace", PartPlace)
  End Sub


  Friend ReadOnly Property VEVA As VeVaCode
    Get
      Return Me.GetParentObj(Of VeVaCode)("VEVA")
    End Get
  End Property

  Friend ReadOnly Property PartGrp As PartGroup
    Get
      Return Me.GetParentObj(Of PartGroup)("PartGrp")
    End Get
  End Property

  Friend ReadOnly Property PartPlace As PartPlace
    Get
      Return Me.GetParentObj(Of PartPlace)("PartPlace")
    End Get
  End Property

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


  Public Function ItemByPk(key As System.Guid) As Part
    If Me.Count <= 0 Then
      Return Nothing
    End If
    Return Me.Where(Function(ByVal itm As Part) Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

  Protected Overrides Sub InsertItemCore(index As Integer, item As Part)
    If item IsNot Nothing Then
      ' Only the parent that was set for this list is stamped. A list with no parent leaves the
      ' item's foreign keys unchanged, and a Nothing item goes straight to the base.
      If VEVA IsNot Nothing Then
        item.VEVANr = VEVA.Code
      End If

      If PartGrp IsNot Nothing Then
        item.PartGrpKey = PartGrp.Key
      End If
      If PartPlace IsNot Nothing Then
        item.PartPlaceKey = PartPlace.Key
      End If
    End If

    MyBase.InsertItemCore(index, item)
  End Sub

  Friend Sub New(parent As PartsManager, list As IEnumerable(Of Part))
    MyBase.New(parent, list)
  End Sub


  Protected Overrides Sub InsertItem(index As Integer, item As Part)
    ' New parts start active from the first day of the current year. ActiveTill is one day before
    ' the start of the year 2100, so the range closes on the last day of the preceding year.
    item.ActiveFrom = New Date(Now.Year, 1, 1)
    item.ActiveTill = New Date(2100, 1, 1).AddDays(-1)
    item.Active = True
    MyBase.InsertItem(index, item)
  End Sub


  Public Function Find(key As Guid) As Part
    Return Me.Where(Function(itm As Part) Object.Equals(itm.Key, key)).FirstOrDefault
  End Function

  Public Function Find(partNr As String) As Part
    If String.IsNullOrEmpty(partNr) Then
      Return Nothing
    End If
    If Me.Count = 0 Then
      Return Nothing
    End If
    ' Matching ignores case under the current culture, so "ab-1" finds "AB-1". An empty or missing
    ' part number and an empty list both return Nothing.
    Return Me.Where(Function(itm As Part) String.Equals(itm.PartNr, partNr, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
  End Function

  Public Function Exists(partNr As String) As Boolean
    If String.IsNullOrEmpty(partNr) Then
      Return False
    End If
    If Me.Count = 0 Then
      Return False
    End If
    ' Uses the same case-insensitive comparison as Find, so Exists is True exactly when Find would
    ' return a part.
    If Me.Where(Function(itm As Part) String.Equals(itm.PartNr, partNr, StringComparison.CurrentCultureIgnoreCase)).Count = 0 Then
      Return False
    End If
    Return True
  End Function

End Class
