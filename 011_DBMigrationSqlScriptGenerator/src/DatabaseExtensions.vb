' Joins drop scripts for foreign-key relations and for tables into one script, with a GO line
' between consecutive statements so each runs as its own batch.
Imports Ixtelix.Entity.DBShema
Imports Ixtelix.Data.Info
Imports System.Text

Public Module DatabaseExtensions


    <System.Runtime.CompilerServices.Extension()>
    Public Function SqlDropRelations(relations As Relations, dbInfo As DatabaseInfo) As String
        If relations Is Nothing Then
            Throw New ArgumentNullException(NameOf(relations))
        End If

        ' Without database info the drop script comes from the model relations for MSSql;
        ' otherwise foreign keys are read through dbInfo for every table in the definition file.
        If dbInfo Is Nothing Then
            Return RelationExtensions.SqlDropRelations(relations, DBAppType.MSSql)
        Else
            Dim fks = dbInfo.GetForeignKeys(relations.DBDefinitionFile.GetAllTableNames().ToArray())
            If fks.Count = 0 Then Return ""

            Dim sb As New StringBuilder()
            Dim tblName As String = ""
            Dim i As Integer = 0

            For Each foreignKey As ForeignKey In fks
                i += 1
                ' A foreign key with the same Name as the one just before it is skipped.
                If tblName = foreignKey.Name Then Continue For
                tblName = foreignKey.Name

                Dim value As String = foreignKey.SqlDropRelation(dbInfo.DBAppType)
                If String.IsNullOrWhiteSpace(value) Then Continue For

                ' GO goes only between non-empty pieces, never before the first or after the last.
                If sb.Length > 0 Then
                    sb.AppendLine()
                    sb.AppendLine("GO")
                End If

                sb.Append(value)
            Next

            Return sb.ToString
        End If

    End Function

    ''' <summary>
	''' Erzeugt ein Drop-Script für alle übergebenen Tables
	''' </summary>
	''' <param name="tables">die Tables, die gelöscht werden sollen</param>
	''' <param name="dbAppType">GuiApp oder TestApp</param>
	''' <returns>ein Drop-Script der Tables</returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function SqlDropTables(ByVal tables As Tables, ByVal dbAppType As DBAppType) As String
		If tables Is Nothing Then
			Throw New ArgumentNullException(NameOf(tables))
		End If

		Dim sb As New StringBuilder()
		Dim i As Integer = 0

        For Each item In tables
            i += 1
            sb.Append(item.SqlDropTable(dbAppType, False))

            ' GO follows every table except the last, so three tables give two GO lines.
            If i < tables.Count Then
                sb.AppendLine()
                sb.AppendLine("GO")
            End If
        Next

		Return sb.ToString
	End Function

End Module
