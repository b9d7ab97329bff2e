#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Hält das fachliche Ergebnis eines ReportServer-Imports.
''' </summary>
Public NotInheritable Class RptSrvImportResult

#Region "Properties"

  ''' <summary>
  ''' Technisches DBExpImp-Ergebnis.
  ''' </summary>
  Public ReadOnly Property ImportResult As ImportResult

  ''' <summary>
  ''' Nicht-kritische ReportServer-Warnungen.
  ''' </summary>
  Public ReadOnly Property Warnings As New List(Of String)

  ''' <summary>
  ''' Gibt an, ob Warnungen aufgetreten sind.
  ''' </summary>
  Public ReadOnly Property HasWarnings As Boolean
    Get
      ' Counts only ReportServer warnings. The DBExpImp result is not inspected, so False does
      ' not by itself mean the import succeeded.
      Return (Warnings.Count > 0)
    End Get
  End Property

#End Region ' Properties

#Region "Constructors"

  ''' <summary>
  ''' Erstellt ein neues ReportServer-Importergebnis.
  ''' </summary>
  Public Sub New(importResult As ImportResult)
    If importResult Is Nothing Then
      Throw New ArgumentNullException(NameOf(importResult))
    End If

    ' Stored unchanged. Warnings are added to the list only after construction.
    Me.ImportResult = importResult
  End Sub

#End Region ' Constructors

End Class
