''' <summary>
''' DB Connection types
''' </summary>
Public Enum ConnType
  ''' <summary>
  ''' This is the zero default, and validation rejects it.
  ''' </summary>
  None
  ODBC
  Manual
End Enum
''' <summary>
''' Import/Export process type
''' </summary>
Public Enum ImpExpProcess
  None
  Import
  Export
End Enum
