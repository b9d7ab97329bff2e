#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Liefert den Klartext des OptionCode für die Dump-Info.
''' </summary>
Public NotInheritable Class OptionCodeInfoProvider

#Region "Constructors"

  ''' <summary>
  ''' Verhindert das Erzeugen einer Instanz.
  ''' </summary>
  Private Sub New()

  End Sub

#End Region ' Constructors

#Region "Methods"

  ''' <summary>
  ''' Ermittelt den OptionCode-Klartext aus dem aktuellen Modus.
  ''' </summary>
  Public Shared Function GetOptionCodeInfo(mode As ExportMode, explicitOptionCodeInfo As String) As String
    ' A non-blank explicit text wins and is returned trimmed, so the mode is not validated in
    ' that case. A blank or whitespace-only text falls back to the mode.
    If Not String.IsNullOrWhiteSpace(explicitOptionCodeInfo) Then
    Return explicitOptionCodeInfo.Trim()
    End If

    TableCatalog.ValidateMode(mode)

    Select Case mode
      Case ExportMode.AllReports
        Return "Alle Reports"
      Case ExportMode.ReportGroup
        Return "Reportgruppe"
      Case ExportMode.SingleReport
        Return "Einzelreport"
      Case ExportMode.StandardReports
        Return "Standardreports"
      Case ExportMode.UserReports
        Return "Benutzerreports"
      Case ExportMode.Variables
        Return "Alle definierten Variablen"
      ' Guard for any mode that passes validation but has no text here.
      Case Else
        Throw New ArgumentOutOfRangeException(NameOf(mode), mode, "Unbekannter ReportServer-Exportmodus.")
    End Select
  End Function

#End Region ' Methods
End Class
