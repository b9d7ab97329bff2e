''' <summary>
''' Die Applikationstypen
''' </summary>
Public Enum AppType
  ''' <summary>
  ''' The values are explicit and not consecutive. Keep each number unchanged when adding members.
  ''' </summary>
  Overall = 0
  Gallanix = 1
  LicManager = 2
  Obolus = 21
  Columna = 25
  DBInterface = 31
  ReportServer = 99
  ''' <summary>The programs whose standard reports the report server names (069 ExportData).</summary>
  Kore = 101
  ModulNachweis = 102
  AnBu = 103
  ''' <summary>
  ''' A Windows desktop program that hosts the report server (010 Api.Application): print button
  ''' shown, standard reports under "DefaultReports".
  ''' </summary>
  Windows = 104
End Enum
