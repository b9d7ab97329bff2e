''' <summary>
''' Beschreibt die fachliche Auswahl für einen ReportServer-Export.
''' </summary>
Public NotInheritable Class ExportSelection

#Region "Properties"

  ''' <summary>
  ''' Auswahl einzelner Reports.
  ''' </summary>
  Public ReadOnly Property ReportKeys As New List(Of Guid)

  ''' <summary>
  ''' Auswahl einzelner Reportgruppen.
  ''' </summary>
  Public ReadOnly Property ReportTreeKeys As New List(Of Guid)

#End Region ' Properties

#Region "Methods"

  ''' <summary>
  ''' Prüft, ob Report-Ids für Detailexporte vorhanden sind.
  ''' </summary>
  Public Function HasReportKeys() As Boolean
    ' Returns False for an empty list. A new instance starts empty, because both lists are
    ' read-only and are only filled in place.
    Return (ReportKeys.Count > 0)
  End Function

  ''' <summary>
  ''' Prüft, ob Reportgruppen-Ids für Detailexporte vorhanden sind.
  ''' </summary>
  Public Function HasReportTreeKeys() As Boolean
    Return (ReportTreeKeys.Count > 0)
  End Function

#End Region ' Methods

End Class
