#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Prüft Ladestrategien fachlich gegen die ReportServer-Funktionalität.
''' </summary>
Public NotInheritable Class ImportStrategyValidator

#Region "Constructors"

  ''' <summary>
  ''' Verhindert das Erzeugen einer Instanz.
  ''' </summary>
  Private Sub New()

  End Sub

#End Region ' Constructors

#Region "Methods"

  ''' <summary>
  ''' Validiert die Ladestrategie.
  ''' </summary>
  Public Shared Sub Validate(loadType As LoadType)
    ' Catches values cast from integers outside the enum, such as CType(99, LoadType), before
    ' the Append check.
    If Not [Enum].IsDefined(GetType(LoadType), loadType) Then
      Throw New ArgumentOutOfRangeException(NameOf(loadType), loadType, "Unbekannte Importstrategie.")
    End If

    ' Append is refused for ReportServer imports. Every other defined strategy passes.
    If loadType = LoadType.Append Then
      Throw New InvalidOperationException("Append wird für ReportServer-Importe nicht unterstützt.")
    End If
  End Sub

#End Region ' Methods

End Class
