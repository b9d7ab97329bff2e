' Turns a table name into an empty DataTable whose columns and keys come from an XML schema. The
' schema is stored as a string resource of that name among this assembly's TableSchemas resources.
Imports System.Globalization
Imports System.IO
Imports System.Resources
Imports System.Text

''' <summary>
''' Class with extension methods for schema information.
''' </summary>
Friend Module SchemaMngr

    Private ReadOnly resMngr As New ResourceManager(GetType(SchemaMngr).Namespace & ".TableSchemas", GetType(SchemaMngr).Assembly)

    Public Function GetTableSchema(schemaName As String) As DataTable

        Dim result As DataTable
        Using schemaTable As New DataTable(schemaName)
            schemaTable.Locale = CultureInfo.InvariantCulture
            Using ms As New MemoryStream
                Dim schema As String = resMngr.GetString(schemaName, CultureInfo.InvariantCulture)
                ' A missing or empty resource entry throws, so every table name passed in needs
                ' its own entry.
                If schema Is Nothing OrElse String.IsNullOrEmpty(schema) Then Throw New InvalidOperationException("Schema für die Tabelle wurde nicht gefunden!")
                Dim enc As Encoding = Encoding.Default
                ' The text is encoded with the platform default encoding and written to the
                ' stream. The stream is then rewound before ReadXmlSchema parses it.
                ms.Write(enc.GetBytes(schema), 0, enc.GetBytes(schema).Length)
                ms.Seek(0, SeekOrigin.Begin)
                schemaTable.ReadXmlSchema(ms)
                result = schemaTable
            End Using
        End Using

        ' A schema that declares no primary key throws, with the table name in the message.
        If result.PrimaryKey.Length <= 0 Then Throw New InvalidOperationException(String.Format("Bei der Tabelle ""{0}"" wurde kein Primärschlüssel gefunden! Bitte überprüfen Sie das XML-Schema.", schemaName))
        Return result

    End Function

End Module
