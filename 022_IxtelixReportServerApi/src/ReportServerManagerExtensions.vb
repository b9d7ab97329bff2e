''' <summary>
''' Gives each of seven entity types that carry a Manager, from TextVar to ReportTree, an
''' IsAdminMode extension that forwards to the overload for ReportServerManager, which returns its
''' AdminMode flag. A Nothing entity and an entity whose Manager is Nothing both give False instead
''' of throwing, because the manager overload checks for Nothing too. All overloads are Friend, so
''' only this assembly can call them.
''' </summary>
Friend Module ReportServerManagerExtensions

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(textVar As TextVar) As Boolean
    If textVar Is Nothing Then Return False
    Return IsAdminMode(textVar.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(reportSort As ReportSort) As Boolean
    If reportSort Is Nothing Then Return False
    Return IsAdminMode(reportSort.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(parameterType As ParameterType) As Boolean
    If parameterType Is Nothing Then Return False
    Return IsAdminMode(parameterType.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(parameterDetail As ParameterDetail) As Boolean
    If parameterDetail Is Nothing Then Return False
    Return IsAdminMode(parameterDetail.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(parameter As Parameter) As Boolean
    If parameter Is Nothing Then Return False
    Return IsAdminMode(parameter.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(report As Report) As Boolean
    If report Is Nothing Then Return False
    Return IsAdminMode(report.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(reportTree As ReportTree) As Boolean
    If reportTree Is Nothing Then Return False
    Return IsAdminMode(reportTree.Manager)
  End Function

  <Runtime.CompilerServices.Extension>
  Friend Function IsAdminMode(repSrvManager As ReportServerManager) As Boolean
    If repSrvManager Is Nothing Then Return False
    Return repSrvManager.AdminMode
  End Function

End Module
