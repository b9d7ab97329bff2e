Imports System
Imports System.Collections.Generic

''' <summary>
''' Meldet Report- und Parameterschlüssel, die nach dem Datenimport nicht zur Datenbank passen.
''' </summary>
Public Interface IReportFileVerifier
    ''' <summary>
    ''' Liefert fehlerhafte Einträge bzw. Reportdateipfade.
    ''' </summary>
    Function VerifyReportFiles() As IReadOnlyList(Of String)
End Interface
