''' <summary>
''' Schema und Schreibweise der Namen in den SQL-Anweisungen.
''' </summary>
Public Module DBInfoConstants

    ''' <summary>
    ''' Setzt einen Namen in eckige Klammern, z.B. Orders wird [Orders].
    ''' </summary>
    Public Function GetQuotedString(name As String) As String
        Return "[" & name & "]"
    End Function

    ''' <summary>
    ''' Das Schema der Tabellen: dbo (SQL Server), DBA (SQL Anywhere), public (PostgreSQL).
    ''' </summary>
    Public Function DBSchema(dbAppType As DBAppType) As String
        Select Case dbAppType
            Case DBAppType.Anywhere : Return "DBA"
            Case DBAppType.PostgreSQL : Return "public"
            Case Else : Return "dbo"
        End Select
    End Function

End Module
