#Region "Imports"

Imports Ixtelix.DBExpImp.Api

#End Region ' Imports

''' <summary>
''' Definiert alle referenzbereinigenden DBExpImp-Schritte für ReportServer-Importe.
''' </summary>
Public NotInheritable Class ReferentialCleanupCatalog

#Region "Constructors"

  ''' <summary>
  ''' Verhindert das Erzeugen einer Instanz.
  ''' </summary>
  Private Sub New()

  End Sub

#End Region ' Constructors

#Region "Methods"

  ''' <summary>
  ''' Erstellt die referenzbereinigenden Schritte für Overwrite-Importe.
  ''' </summary>
  Public Shared Function CreateRules(mode As ExportMode, loadType As LoadType) As IReadOnlyList(Of ReferentialCleanupRule)
    If Not ShouldCreateRules(mode, loadType) Then
      ' An empty array rather than Nothing, so callers can pass the result to AddRange without a
      ' null check.
      Return Array.Empty(Of ReferentialCleanupRule)()
    End If

    Return New List(Of ReferentialCleanupRule) From {
        CreateReportChildRule("tblASCustReportSettings"),
        CreateReportChildRule("tblASFavorites")
      }
  End Function

  ''' <summary>
  ''' Gibt an, ob überhaupt referenzbereinigende Schritte benötigt werden.
  ''' </summary>
  Public Shared Function ShouldCreateRules(mode As ExportMode, loadType As LoadType) As Boolean
    ' Non-Overwrite loads get no rules for any mode, and an unknown mode does not throw on this
    ' path.
    If loadType <> LoadType.Overwrite Then
      Return False
    End If

    ' Only full imports of all or standard reports get cleanup rules. Partial modes and
    ' Variables get none.
    Select Case mode
      Case ExportMode.AllReports,
           ExportMode.StandardReports
        Return True
      Case ExportMode.ReportGroup,
           ExportMode.SingleReport,
           ExportMode.UserReports,
           ExportMode.Variables
        Return False

      Case Else
        Throw New ArgumentOutOfRangeException(NameOf(mode), mode, "Unbekannter ReportServer-Exportmodus.")
    End Select
  End Function

  ''' <summary>
  ''' Erstellt eine Kindbeziehung, deren obsolete Datensätze entfernt werden.
  ''' </summary>
  Private Shared Function CreateReportChildRule(childTableName As String) As ReferentialCleanupRule
    ' Rows of the child table whose ReportKey matches no Key in tblASReports are deleted.
    Return New ReferentialCleanupRule With {
      .ChildTableName = childTableName,
      .ChildColumnName = "ReportKey",
      .ParentTableName = "tblASReports",
      .ParentColumnName = "Key",
      .CleanupMode = ReferentialCleanupMode.OrphansWithoutParent
    }
  End Function

#End Region ' Methods

End Class
