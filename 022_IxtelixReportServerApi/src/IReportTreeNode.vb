Imports System.ComponentModel

''' <summary>
''' Interface für einen ReportTreeNode
''' </summary>
''' <remarks>Dieses Interface kann sowohl auf ReportTree, als auch Report-Objekte angewendet werden. Es ist die Quelle für die
''' Datenbindung an einen WPF-TreeView.</remarks>
Public Interface IReportTreeNode

  ''' <summary>
  ''' Eindeutiger Schlüssel des Nodes.
  ''' </summary>
  ''' <value>Type: <see cref="System.Guid"/></value>
  ReadOnly Property Key As Guid

  ''' <summary>
  ''' Text für das Display (Anzeige).
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property DisplayName As String

  ''' <summary>
  ''' Tree Type.
  ''' </summary>
  Property TreeType As ReportTreeType

  ''' <summary>
  ''' Stufe in der Hierarchie im Baum
  ''' </summary>
  ''' <value>Type: <see cref="Integer"/></value>
  ReadOnly Property Level As Integer

  ''' <summary>
  ''' Prüft, ob das Objekt an der Wurzel des Baumes steht.
  ''' Wenn Root -> LEVEL = 0
  ''' </summary>
  ''' <value>Type: <see cref="Boolean"/></value>
  ReadOnly Property IsRoot As Boolean

  ''' <summary>
  ''' Prüft, ob das Objekt ein Report ist.
  ''' </summary>
  ''' <value>Type: <see cref="Boolean"/></value>
  ReadOnly Property IsReport As Boolean

  ''' <summary>
  ''' Prüft, ob das Objekt ein Favorites ist.
  ''' </summary>
  ''' <value>Type: <see cref="Boolean"/></value>
  ReadOnly Property IsFavorite As Boolean

End Interface
