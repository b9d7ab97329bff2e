#Region "Imports"

Imports Ixtelix.ReportServer.Api

#End Region ' Imports

''' <summary>
''' Repariert fehlerhafte Root-Gruppen-Keys in importierten Reports.
''' </summary>
Public NotInheritable Class RootGroupFixer
  Implements IRootGroupFixer

#Region "Fields"

  Private Shared ReadOnly DefaultRootGroupKey As New Guid("00000000-0000-0000-0000-000000000001")
  Private Shared ReadOnly UserRootGroupKey As New Guid("00000000-0000-0000-0000-000000000002")

  Private ReadOnly _reportServerManager As ReportServerManager

#End Region ' Fields

#Region "Constructors"

  Public Sub New(reportServerManager As ReportServerManager)
    If reportServerManager Is Nothing Then
      Throw New ArgumentNullException(NameOf(reportServerManager))
    End If

    _reportServerManager = reportServerManager
  End Sub

#End Region ' Constructors

#Region "Methods"

  ''' <summary>
  ''' Korrigiert die Keys aller Reportgruppen, falls dies nötig ist.
  ''' </summary>
  Public Function FixRootGroupKeys() As Boolean Implements IRootGroupFixer.FixRootGroupKeys
    Dim fixed As Boolean

    ' Both root groups are always processed, and the result is True if either one changed.
    fixed = FixRootGroup(_reportServerManager.DefaultGroup, DefaultRootGroupKey)
    If FixRootGroup(_reportServerManager.UserGroup, UserRootGroupKey) Then
      fixed = True
    End If

    Return fixed
  End Function

  ''' <summary>
  ''' Korrigiert die Keys einer Wurzel-Reportgruppe, falls dies nötig ist.
  ''' </summary>
  Private Shared Function FixRootGroup(rootGroup As ReportTree, expectedKey As Guid) As Boolean
    Dim rootGroupKey As Guid
    Dim reportTrees As List(Of ReportTree)

    If rootGroup Is Nothing Then
      Return False
    End If

    ' The key is already correct, so nothing is saved and the children stay untouched.
    If rootGroup.Key = expectedKey Then
      Return False
    End If

    ' The loops below work on this snapshot, taken before any child group is changed.
    reportTrees = New List(Of ReportTree)(rootGroup.ReportTrees)
    ' Erst die Children umhängen..
    DetachChildGroups(reportTrees)
    ' ..dann Key des Parentknotens ändern.
    rootGroup.Key = expectedKey
    ' If an exception occurs after the detach step, the saved children remain with an empty
    ' parent key.
    rootGroup.Save(False)
    ' und schließlich wieder die Children anhängen
    AttachChildGroups(reportTrees, expectedKey)

    Return True
  End Function

  ''' <summary>
  ''' Hängt die angegebenen Children von ihrem Parent los.
  ''' </summary>
  Private Shared Sub DetachChildGroups(childGroups As IEnumerable(Of ReportTree))
    For Each childGroup In childGroups
      ' Guid.Empty leaves the group without a parent while the root key is replaced.
      childGroup.ParentNodeKey = Guid.Empty
      childGroup.Save(False)
    Next
  End Sub

  ''' <summary>
  ''' Hängt die angegebenen Children an ihren Parent.
  ''' </summary>
  Private Shared Sub AttachChildGroups(childGroups As IEnumerable(Of ReportTree), expectedRootKey As Guid)
    For Each childGroup In childGroups
      childGroup.ParentNodeKey = expectedRootKey
      childGroup.Save(False)
    Next
  End Sub

#End Region ' Methods

End Class
