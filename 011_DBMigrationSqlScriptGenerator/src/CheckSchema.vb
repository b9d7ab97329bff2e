Imports System.Collections.ObjectModel
Imports System.Text
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

''' <summary>
''' Art einer Abweichung zwischen Schema-Definition und Datenbank (bzw. älterer Version).
''' </summary>
Public Enum DiffStatus
    ''' <summary>
    ''' Used as the default key status and when two key column lists match.
    ''' </summary>
    None
    ''' <summary>
    ''' Present in the new definition but absent, or marked deleted, in the old one; for keys, no
    ''' old key columns exist.
    ''' </summary>
    Create
    ''' <summary>
    ''' Present on both sides but with different text: the column signature, the table name or the
    ''' key column list.
    ''' </summary>
    Changed
    ''' <summary>
    ''' Present in the old definition but absent, or marked deleted, in the new one.
    ''' </summary>
    Delete
End Enum

''' <summary>
''' Eine Abweichung: was sich geändert hat, mit dem alten und dem neuen Wert (z.B. dem Namen des
''' Schlüssels in der Datenbank).
''' </summary>
Public Class DiffInfo

    ''' <summary>
    ''' Only the status is required; a status-only instance such as DiffInfo(DiffStatus.None) is the
    ''' "nothing changed" value that ShemaDiffList starts with.
    ''' </summary>
    Public Sub New(diffStatus As DiffStatus, Optional name As String = Nothing, Optional oldValue As String = Nothing, Optional newValue As String = Nothing)
        Me.DiffStatus = diffStatus
        Me.Name = name
        Me.OldValue = oldValue
        Me.NewValue = newValue
    End Sub

    ''' <summary>
    ''' Set only by the constructor, so an instance never changes after creation.
    ''' </summary>
    Public ReadOnly Property DiffStatus As DiffStatus
    Public ReadOnly Property Name As String
    Public ReadOnly Property OldValue As String
    Public ReadOnly Property NewValue As String

    Public Overrides Function ToString() As String
        ' For example, Changed with "Name", "tblA" and "tblB" gives "Changed Name: tblA -> tblB".
        ' Nothing values appear as empty text.
        Return $"{DiffStatus} {Name}: {OldValue} -> {NewValue}"
    End Function

End Class

''' <summary>
''' Die Abweichungen einer Tabelle: je Spalte eine DiffInfo, dazu Primär- und Unique-Schlüssel.
''' </summary>
Public Class ShemaDiffList
    Inherits List(Of DiffInfo)

    ''' <summary>
    ''' Both key statuses start as None, so a new, empty list reports HasDiff = False.
    ''' </summary>
    Public Property PrimaryKeyStatus As New DiffInfo(DiffStatus.None)
    Public Property UniqueKeyStatus As New DiffInfo(DiffStatus.None)

    Public ReadOnly Property HasDiff As Boolean
        Get
            ' Key status None counts as no difference even when CompareKeys has filled in the name
            ' and values.
            Return Count > 0 OrElse PrimaryKeyStatus.DiffStatus <> DiffStatus.None OrElse UniqueKeyStatus.DiffStatus <> DiffStatus.None
        End Get
    End Property

End Class

''' <summary>
''' Vergleicht Tabellen der Schema-Definition mit einer älteren Version und mit der Datenbank.
''' </summary>
Public Module CheckSchema

    ''' <summary>
    ''' Die Spalten, die zwischen zwei Versionen einer Tabelle (gleiche Id) neu, gelöscht oder
    ''' geändert sind, sowie der geänderte Primär- und Unique-Schlüssel.
    ''' </summary>
    Public Function CheckTable(newTable As Table, oldTable As Table) As ShemaDiffList
        If newTable Is Nothing Then Throw New ArgumentNullException(NameOf(newTable))
        If oldTable Is Nothing Then Throw New ArgumentNullException(NameOf(oldTable))

        Dim diff As New ShemaDiffList
        ' A table rename is recorded as an ordinary list entry named "Name", next to the column
        ' entries.
        If newTable.Name <> oldTable.Name Then diff.Add(New DiffInfo(DiffStatus.Changed, "Name", oldTable.Name, newTable.Name))
        ' Columns are matched by Id, not by name. A renamed column therefore shows up as one
        ' Changed entry, because ColumnText includes the name, rather than as a Delete plus a
        ' Create.
        For Each col As Column In newTable.ActiveColumns
            Dim oldCol As Column = oldTable.Columns.ItemById(col.Id)
            ' An old column marked Deleted counts as missing, so bringing it back in the new
            ' version is reported as Create.
            If oldCol Is Nothing OrElse oldCol.Deleted Then
                diff.Add(New DiffInfo(DiffStatus.Create, col.Name, Nothing, ColumnText(col)))
            ElseIf ColumnText(col) <> ColumnText(oldCol) Then
                diff.Add(New DiffInfo(DiffStatus.Changed, col.Name, ColumnText(oldCol), ColumnText(col)))
            End If
        Next
        ' The second pass is needed because the first only walks the new table's active columns
        ' and so cannot see columns that have gone.
        For Each oldCol As Column In oldTable.ActiveColumns
            Dim col As Column = newTable.Columns.ItemById(oldCol.Id)
            If col Is Nothing OrElse col.Deleted Then diff.Add(New DiffInfo(DiffStatus.Delete, oldCol.Name, ColumnText(oldCol), Nothing))
        Next
        ' The old table's generated key name goes into the result, so a Delete or Changed status
        ' carries the name of the key to be dropped.
        diff.PrimaryKeyStatus = CompareKeys(oldTable.GetPKColumnNames(), newTable.GetPKColumnNames(), oldTable.CreatePrimaryKeyName())
        diff.UniqueKeyStatus = CompareKeys(oldTable.GetUKColumnNames(), newTable.GetUKColumnNames(), oldTable.CreateUniqueKeyName())
        Return diff
    End Function

    ''' <summary>
    ''' Vergleicht Primär- und Unique-Schlüssel der Tabelle mit denen in der Datenbank; OldValue ist
    ''' der Name des Schlüssels in der Datenbank. Nothing, wenn die Tabelle dort fehlt.
    ''' </summary>
    Public Function CheckPkAndUk(table As Table, dbInfo As DatabaseInfo) As ShemaDiffList
        If table Is Nothing Then Throw New ArgumentNullException(NameOf(table))
        If dbInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dbInfo))
        ' Nothing here, as opposed to an empty list, tells the caller the table does not exist in
        ' the database at all.
        If Not dbInfo.ExistsTable(table.Name) Then Return Nothing

        Dim diff As New ShemaDiffList
        Dim pkName As String = dbInfo.GetPrimaryKeyName(table.Name)
        ' Only rows belonging to the reported primary key constraint are kept, so columns of other
        ' constraints on the same table do not mix into the comparison.
        Dim dbPkCols As List(Of String) = dbInfo.GetPrimaryKeys(table.Name).Where(Function(itm) itm.Name = pkName).Select(Function(itm) itm.ColumnName).ToList()
        diff.PrimaryKeyStatus = CompareKeys(dbPkCols, table.GetPKColumnNames(), pkName)

        Dim ukName As String = dbInfo.GetUniqueKeyName(table.Name)
        ' Same filtering as for the primary key, against the unique key name the database reports.
        Dim dbUkCols As List(Of String) = dbInfo.GetUniqueKeys(table.Name).Where(Function(itm) itm.Name = ukName).Select(Function(itm) itm.ColumnName).ToList()
        diff.UniqueKeyStatus = CompareKeys(dbUkCols, table.GetUKColumnNames(), ukName)
        Return diff
    End Function

    ''' <summary>
    ''' Column order matters and case does not, because the joined texts are compared. Old "Id" with
    ''' new "ID" gives None, but old A,B with new B,A gives "A,B" against "B,A", which is Changed.
    ''' </summary>
    Private Function CompareKeys(oldCols As List(Of String), newCols As List(Of String), oldName As String) As DiffInfo
        Dim oldText As String = String.Join(",", oldCols)
        Dim newText As String = String.Join(",", newCols)
        ' The lists are joined before this check, so an empty list yields an empty text.
        If oldCols.Count = 0 AndAlso newCols.Count = 0 Then Return New DiffInfo(DiffStatus.None)
        ' A new key has no name yet, so only its column list is returned.
        If oldCols.Count = 0 Then Return New DiffInfo(DiffStatus.Create, Nothing, Nothing, newText)
        ' The old name goes into both Name and OldValue so the caller knows which key to drop.
        If newCols.Count = 0 Then Return New DiffInfo(DiffStatus.Delete, oldName, oldName, Nothing)
        If String.Equals(oldText, newText, StringComparison.OrdinalIgnoreCase) Then Return New DiffInfo(DiffStatus.None, oldName, oldName, newText)
        Return New DiffInfo(DiffStatus.Changed, oldName, oldName, newText)
    End Function

    ''' <summary>
    ''' Always renders the type for MSSql, so a difference that would only show in the Anywhere type
    ''' text cannot register as a column change. Parts are joined with "|", for example name, then
    ''' "nvarchar(50)", then AllowNull, then the default value.
    ''' </summary>
    Private Function ColumnText(col As Column) As String
        Return String.Join("|", col.Name, Utilities.DbmGetSqlDataType(col.GetDataTypeInfo(), DBAppType.MSSql), col.AllowNull, col.GetDefaultValueWhenRequired())
    End Function

End Module

''' <summary>
''' Umwandlungen der Datentypen und SQL-Bausteine, die mehrere Skripte brauchen.
''' </summary>
Public Module Utilities

    ''' <summary>
    ''' Der SQL-Datentyp einer Spalte, z.B. nvarchar(50), nvarchar(max), decimal(18, 4).
    ''' </summary>
    Public Function DbmGetSqlDataType(dtInfo As DataTypeInfo, dbAppType As DBAppType) As String
        If dtInfo Is Nothing Then Throw New ArgumentNullException(NameOf(dtInfo))
        Dim anywhere As Boolean = (dbAppType = DBAppType.Anywhere)
        Select Case dtInfo.DataType
            Case DataType.NVarchar
                ' A Size of zero or less means unlimited: "nvarchar(max)" on MSSql and "long
                ' nvarchar" on Anywhere. Size 50 gives "nvarchar(50)" on both.
                If dtInfo.Size <= 0 Then Return If(anywhere, "long nvarchar", "nvarchar(max)")
                Return $"nvarchar({dtInfo.Size})"
            Case DataType.VarBinary
                If dtInfo.Size <= 0 Then Return If(anywhere, "long binary", "varbinary(max)")
                Return $"varbinary({dtInfo.Size})"
            ' Size is the precision. Size 18 with Scale 4 gives "decimal(18, 4)".
            Case DataType.Decimal : Return $"decimal({dtInfo.Size}, {dtInfo.Scale})"
            ' The two Anywhere mappings swap names: a Datetime column is "timestamp" on Anywhere,
            ' while an MSSql timestamp is written as "binary(8)" there.
            Case DataType.Datetime : Return If(anywhere, "timestamp", "datetime")
            Case DataType.Timestamp : Return If(anywhere, "binary(8)", "timestamp")
            Case DataType.None, DataType.Unknown : Throw New ArgumentException("Kein Datentyp angegeben", NameOf(dtInfo))
            ' Any other type uses its enum name in lower case, so DataType.Int becomes "int".
            Case Else : Return dtInfo.DataType.ToString().ToLowerInvariant()
        End Select
    End Function

    ''' <summary>
    ''' Several source types collapse into one, for example Single and Double both become Float, and
    ''' AutoNumber becomes plain Int. Anything unmapped returns None, which DbmGetSqlDataType
    ''' rejects with an ArgumentException.
    ''' </summary>
    Public Function ConvertToDataType(atDataType As AtDataType) As DataType
        Select Case atDataType
            Case AtDataType.VarChar : Return DataType.NVarchar
            Case AtDataType.Int, AtDataType.AutoNumber : Return DataType.Int
            Case AtDataType.Single, AtDataType.Double : Return DataType.Float
            Case AtDataType.DateTime, AtDataType.SmallDateTime : Return DataType.Datetime
            Case AtDataType.Image : Return DataType.VarBinary
            Case AtDataType.Guid : Return DataType.Uniqueidentifier
            Case AtDataType.Boolean : Return DataType.Bit
            Case AtDataType.Decimal : Return DataType.Decimal
            Case Else : Return DataType.None
        End Select
    End Function

    ''' <summary>
    ''' ALTER TABLE [schema].[table] der Tabelle, zu der die Einschränkung gehört.
    ''' </summary>
    Public Function SqlAlterTable(constraint As Constraint, dbAppType As DBAppType) As String
        If constraint Is Nothing Then Throw New ArgumentNullException(NameOf(constraint))
        ' The schema comes from the database type, and both schema and table name are passed
        ' through GetQuotedString.
        Return "ALTER TABLE " & DBInfoConstants.GetQuotedString(DBInfoConstants.DBSchema(dbAppType)) & "." & DBInfoConstants.GetQuotedString(constraint.TableName)
    End Function

    ''' <summary>
    ''' Skript, das eine Eigenschaft (z.B. MS_Description) an eine Tabelle oder, mit columnName, an
    ''' eine Spalte hängt.
    ''' </summary>
    Public Function SqlScrAddExtendedProperty(propName As String, value As String, schema As String, tableName As String, columnName As String) As String
        Dim sb As New StringBuilder("EXEC sys.sp_addextendedproperty @name=")
        sb.Append(SqlText(propName)).Append(", @value=").Append(SqlText(value))
        sb.Append(", @level0type=N'SCHEMA', @level0name=").Append(SqlText(schema))
        sb.Append(", @level1type=N'TABLE', @level1name=").Append(SqlText(tableName))
        ' The column level is added only for a non-blank columnName; otherwise the property
        ' attaches to the table itself.
        If Not String.IsNullOrWhiteSpace(columnName) Then sb.Append(", @level2type=N'COLUMN', @level2name=").Append(SqlText(columnName))
        Return sb.ToString()
    End Function

    Private Function SqlText(value As String) As String
        ' Nothing becomes N'', and single quotes are doubled, so "it's" becomes N'it''s'.
        Return "N'" & If(value, "").Replace("'", "''") & "'"
    End Function

End Module
