''' <summary>
''' Turns an RptVariables value into a variable key by prefixing its ToString text with "@".
''' </summary>
Friend Module VariableExtensions

  <Runtime.CompilerServices.Extension>
  Friend Function GetRptVariableName(variable As RptVariables) As String
    Return "@" & variable.ToString
  End Function

End Module
