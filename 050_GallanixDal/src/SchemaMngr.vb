' Builds a DataTable from XSD text stored under schemaName in this assembly's TableSchemas
' resources, and requires that the schema define a primary key.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Resources
Imports System.Text

Module SchemaMngr

    Private ReadOnly resMngr As New ResourceManager($"{GetType(SchemaMngr).Namespace}.TableSchemas", GetType(SchemaMngr).Assembly)

    Public Function GetTableSchema(ByVal schemaName As String) As DataTable
        Dim schemaTable As DataTable
        Using dtSchema As New DataTable(schemaName)
            dtSchema.Locale = CultureInfo.InvariantCulture
            Using ms As New MemoryStream
                Dim xsdSchema As String = resMngr.GetString(schemaName, CultureInfo.InvariantCulture)
                ' A missing or empty resource stops here instead of producing a table with no
                ' columns.
                If (xsdSchema Is Nothing OrElse String.IsNullOrEmpty(xsdSchema)) Then Throw New InvalidOperationException("Schema für die Tabelle wurde nicht gefunden!")
                Dim encodingS As Encoding = Encoding.Default
                ms.Write(encodingS.GetBytes(xsdSchema), 0, encodingS.GetBytes(xsdSchema).Length)
                ' Write leaves the stream positioned at its end; rewinding lets ReadXmlSchema read
                ' from the first byte.
                ms.Seek(0, SeekOrigin.Begin)
                dtSchema.ReadXmlSchema(ms)
                schemaTable = dtSchema
            End Using
        End Using
        If schemaTable.PrimaryKey.Length <= 0 Then Throw New InvalidOperationException($"Bei der Tabelle ""{schemaName}"" wurde kein Primärschlüssel gefunden! Bitte überprüfen Sie das XML-Schema.")
        Return schemaTable
    End Function

End Module
