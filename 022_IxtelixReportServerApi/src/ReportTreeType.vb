''' <summary>
''' Die Report Baum Typen:
''' <para>DefaultTree – Vordefinierter (Standard) Baum</para>
''' <para>UserTree – Benutzerbaum</para>
''' </summary>
Public Enum ReportTreeType
  ''' <summary>Vordefinierter (Standard) Baum</summary>
  DefaultTree = 0
  ''' <summary>Benutzerbaum</summary>
  UserTree = 1
End Enum
