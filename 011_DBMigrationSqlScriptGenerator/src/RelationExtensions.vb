' Builds SQL text that drops and creates foreign-key constraints for MSSql or PostgreSQL.
' SqlDropRelations and SqlCreateRelations loop over a Relations collection and hand each relation
' to a per-relation builder. They join the fragments with a "GO" line, with none after the last. A
' drop is wrapped in an OBJECT_ID existence test. A create emits ALTER TABLE ... ADD CONSTRAINT,
' and on MSSql a second batch that turns constraint checking on or off, decided by SqlWithNoCheck.
Imports System.Text
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

Public Module RelationExtensions
    <Runtime.CompilerServices.Extension()>
    Public Function SqlDropRelations(relations As Relations, dbAppType As DBAppType) As String

        If relations Is Nothing Then Throw New ArgumentNullException("relations")

        ' An empty collection gives an empty string, not Nothing.
        If relations.Count = 0 Then Return ""
        Dim intCnt As Integer

        Dim sb As New StringBuilder()
        intCnt = 0
        For Each relation As Relation In relations
            intCnt += 1
            sb.Append(relation.SqlDropRelation(dbAppType))
            ' With three relations, "GO" follows the first and second fragments only, so the
            ' script never ends with a dangling separator.
            If intCnt < relations.Count Then
                sb.AppendLine()
                sb.AppendLine("GO")
            End If
        Next

        Return sb.ToString()
    End Function
    <Runtime.CompilerServices.Extension()>
    Friend Function SqlDropRelation(relation As Relation, dbAppType As DBAppType) As String

        If relation Is Nothing Then Throw New ArgumentNullException("relation")

        Dim sb As New StringBuilder()
        ' With isNotExists False this yields e.g. "IF OBJECT_ID('schema.name', 'F') IS NOT NULL",
        ' and the tab-indented ALTER on the next line acts as the IF's body.
        sb.AppendLine(relation.SqlIsExistsRelation(dbAppType, False))
        sb.Append(vbTab)
        sb.Append(relation.FkTable.SqlAlterTable(dbAppType, False))
        sb.Append(" DROP ")
        ' The keyword after DROP depends on the target, and the constraint name is quoted here,
        ' unlike inside the OBJECT_ID test.
        If dbAppType = DBAppType.PostgreSQL Then
            sb.Append("FOREIGN KEY ")
        Else
            sb.Append("CONSTRAINT ")
        End If
        sb.Append(DBInfoConstants.GetQuotedString(relation.Name))

        Return sb.ToString()
    End Function
    <Runtime.CompilerServices.Extension()>
    Private Function SqlIsExistsRelation(relation As Relation, dbAppType As DBAppType, isNotExists As Boolean) As String
        If relation Is Nothing Then Throw New ArgumentNullException("relation")
        Dim sb As StringBuilder = New StringBuilder()
        ' Inside OBJECT_ID the schema and relation name are joined with a dot without quoting.
        sb.Append("IF OBJECT_ID('")
        sb.Append(DBInfoConstants.DBSchema(dbAppType))
        sb.Append(".")
        sb.Append(relation.Name)
        ' Only non-PostgreSQL targets pass the 'F' type argument, which limits the lookup to
        ' foreign-key objects.
        If dbAppType = DBAppType.PostgreSQL Then
            sb.Append("') ")
        Else
            sb.Append("', 'F') ")
        End If
        ' The only caller in this module passes False, so the drop runs only when the constraint
        ' is found.
        If isNotExists Then
            sb.Append("IS NULL")
        Else
            sb.Append("IS NOT NULL")
        End If
        Return sb.ToString()
    End Function
    <Runtime.CompilerServices.Extension()>
    Public Function SqlCreateRelations(relations As Relations,
                                       dbAppType As DBAppType,
                                       Optional noCheck As Boolean = False) As String
        If relations Is Nothing Then Throw New ArgumentNullException("relations")

        If relations.Count = 0 Then Return ""
        Dim sb As New StringBuilder
        Dim count As Integer = 0
        For Each relation As Relation In relations
            count += 1
            sb.Append(relation.SqlCreateRelation(dbAppType, noCheck))
            ' Separation by "GO" follows the same rule as in SqlDropRelations.
            If count < relations.Count Then
                sb.AppendLine
                sb.AppendLine("GO")
            End If
        Next
        Return sb.ToString()
    End Function
    <Runtime.CompilerServices.Extension()>
    Friend Function SqlCreateRelation(relation As Relation,
                                       dbAppType As DBAppType,
                                       Optional noCheck As Boolean = False) As String

        If relation Is Nothing Then Throw New ArgumentNullException("relation")

        Dim sb As New StringBuilder
        sb.AppendLine(relation.SqlCreateRelationCore(dbAppType, noCheck))

        ' On MSSql the ADD CONSTRAINT batch is followed by "GO" and a separate CHECK or NOCHECK
        ' CONSTRAINT statement. Other targets get only the core statement plus a newline.
        If dbAppType = DBAppType.MSSql Then
            sb.AppendLine("GO")
            sb.Append(relation.SqlCheckNoCheckRelation(dbAppType, noCheck))
        End If

        Return sb.ToString()

    End Function
    <Runtime.CompilerServices.Extension()>
    Private Function SqlCreateRelationCore(relation As Relation,
                                       dbAppType As DBAppType,
                                       Optional noCheck As Boolean = False) As String

        If relation Is Nothing Then Throw New ArgumentNullException("relation")

        Dim sb As New StringBuilder
        Dim i, count As Integer
        Dim deleteAction As String
        count = relation.RelationColumns.Count

        sb.AppendLine(relation.FkTable.SqlAlterTable(dbAppType, False))
        sb.Append(vbTab)
        ' WITH CHECK or WITH NOCHECK is emitted only for MSSql and uses the same decision as the
        ' later CHECK/NOCHECK statement.
        If dbAppType = DBAppType.MSSql Then
            If relation.SqlWithNoCheck(noCheck) Then
                sb.Append("WITH NOCHECK ")
            Else
                sb.Append("WITH CHECK ")
            End If
        End If
        sb.Append("ADD CONSTRAINT ")
        sb.AppendLine(DBInfoConstants.GetQuotedString(relation.Name))
        sb.Append(vbTab)
        sb.Append("FOREIGN KEY")
        sb.Append("(")
        i = 0
        ' Columns whose FkColumn is Nothing are skipped. A comma is written only when the last
        ' character is not "(", so columns A, Nothing, B give "(A,B)".
        For Each column As RelationColumn In relation.RelationColumns
            i += 1
            If Not column.FkColumn Is Nothing Then
                If sb.Chars(sb.Length - 1) <> "("c Then
                    sb.Append(",")
                End If
                sb.Append(DBInfoConstants.GetQuotedString(column.FkColumn.Name))
            End If
        Next
        sb.AppendLine(")")

        sb.Append(vbTab)
        sb.Append("REFERENCES ")
        ' The referenced table is qualified with the quoted schema for the target.
        sb.Append(DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)))
        sb.Append(".")
        sb.Append(DBInfoConstants.GetQuotedString(relation.PkTable.Name))
        sb.Append("(")
        i = 0
        ' The referenced column list is built like the FK list, but is filtered on PkColumn alone.
        For Each column As RelationColumn In relation.RelationColumns
            i += 1
            If Not column.PkColumn Is Nothing Then
                If sb.Chars(sb.Length - 1) <> "("c Then
                    sb.Append(",")
                End If
                sb.Append(DBInfoConstants.GetQuotedString(column.PkColumn.Name))
            End If
        Next
        sb.AppendLine(")")

        ' One action serves both ON DELETE and ON UPDATE: RESTRICT on PostgreSQL, NO ACTION
        ' otherwise.
        If dbAppType = DBAppType.PostgreSQL Then
            deleteAction = "RESTRICT"
        Else
            deleteAction = "NO ACTION"
        End If

        sb.Append(vbTab)
        sb.AppendLine("ON DELETE " & deleteAction)
        sb.Append(vbTab)
        sb.Append("ON UPDATE " & deleteAction)


        Return sb.ToString()

    End Function
    <Runtime.CompilerServices.Extension()>
    Private Function SqlCheckNoCheckRelation(relation As Relation,
                                       dbAppType As DBAppType,
                                       Optional noCheck As Boolean = False) As String

        If relation Is Nothing Then Throw New ArgumentNullException("relation")


        Dim sb As New StringBuilder

        ' Non-MSSql targets get Nothing; SqlCreateRelation calls this only for MSSql.
        If Not dbAppType = DBAppType.MSSql Then
            Return Nothing
        End If

        sb.Append(relation.FkTable.SqlAlterTable(dbAppType, False))

        ' A constraint added WITH NOCHECK is also left disabled here, because both use
        ' SqlWithNoCheck.
        If relation.SqlWithNoCheck(noCheck) Then
            sb.Append(" NOCHECK CONSTRAINT ")
        Else
            sb.Append(" CHECK CONSTRAINT ")
        End If
        sb.Append(DBInfoConstants.GetQuotedString(relation.Name))

        Return sb.ToString()
    End Function
    <Runtime.CompilerServices.Extension()>
    Private Function SqlWithNoCheck(relation As Relation, noCheck As Boolean) As Boolean

        If relation Is Nothing Then Throw New ArgumentNullException("relation")

        ' A True flag from the caller always wins. With noCheck False, a relation whose
        ' DependencyDataAction is Nocheck still gives True; any other action gives False.
        If noCheck = True Then
            Return noCheck
        End If

        If relation.DependencyDataAction = Ixtelix.Core.DependencyUpdateAction.Nocheck Then
            Return True
        End If

        Return False

    End Function

End Module
