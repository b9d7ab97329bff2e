' Holds the columns of one dump table in file order, together with the table's key, binary flags
' and the line range of its value rows. Callers fill it in steps. UpdateColumns builds the columns
' from the name list. UpdateTypes then needs a list of the same length to set types, derive a key
' and collect binary file names. UpdateValues does the same for one row's values. Duplicate column
' names are refused on insertion.
Imports System.Collections.ObjectModel

Friend Class DumpTable
	Inherits Collection(Of DumpColumn)

	Public Sub New(dumpReader As DumpReader,
	               tableName As String)
		If dumpReader Is Nothing Then Throw New ArgumentNullException(NameOf(dumpReader))
		If String.IsNullOrWhiteSpace(tableName) Then Throw New ArgumentNullException(NameOf(tableName))
		_DumpReader = dumpReader
		_TableName = tableName
	End Sub

	Public ReadOnly Property DisplayInfo As String
		Get
			Dim binaryInfo As String = If(HasBinaryData, " [Has binary data]", String.Empty)
			Return $"{TableName} - Rows: {RowCount:N0} - Columns: {Count}{binaryInfo}"
		End Get
	End Property

	Public ReadOnly Property DumpReader As DumpReader

	Public ReadOnly Property TableName As String

	Public Property PrimaryKey As String()

	Public Property HasBinaryData As Boolean

	Public Property HasIdentity As Boolean

	Public ReadOnly Property BinaryFileNames As New List(Of String)

	Public Property ValueStartLine As Integer

	Public Property ValueEndLine As Integer

	Public ReadOnly Property HasPrimaryKey As Boolean
		Get
			Return PrimaryKey IsNot Nothing AndAlso
			       PrimaryKey.Length > 0
		End Get
	End Property

	Public ReadOnly Property RowCount As Integer
		Get
			If ValueEndLine = 0 AndAlso ValueStartLine = 0 Then
				Return 0
			Else
				Return (ValueEndLine - ValueStartLine) + 1
			End If
		End Get
	End Property

	Public Overloads Sub Add(dumpTable As DumpTable,
	                         columnName As String,
	                         index As Integer)
		MyBase.Add(New DumpColumn(dumpTable, columnName, index))
	End Sub

	Public Sub UpdateColumns(values As List(Of String))
		If values Is Nothing Then _
			Throw New ArgumentNullException("values")

		' Clearing first means the duplicate check in InsertItem compares only names within the
		' new list. A repeated name there throws InvalidOperationException.
		MyBase.Clear()
		For i As Integer = 0 To values.Count - 1
			Add(Me, values(i), i)
		Next
	End Sub

	''' <summary>
	''' Updates the DataType property of all columns, and also the
	''' PrimaryKey property if values are presented.
	''' </summary>
	Public Sub UpdateTypes(values As List(Of String))
		EnsureValueCount(values)
		For i As Integer = 0 To values.Count - 1
			Me(i).SetDataType(values(i))

			' Neither this loop nor LoadBinaryFileNames ever resets HasBinaryData to False.
			If HasBinaryData = False AndAlso
			   Me(i).IsBinary Then
				HasBinaryData = True
			End If
		Next
		' Without a given key, the first column whose name ends in Key, ignoring case, becomes a
		' single-column key, for example CustomerKey. If none matches, the table stays keyless.
		If HasPrimaryKey = False Then
			Dim c As DumpColumn = Me.FirstOrDefault(Function(column) _
				column.ColumnName.EndsWith("Key",
				StringComparison.InvariantCultureIgnoreCase))
			If c IsNot Nothing Then PrimaryKey = {c.ColumnName}
		End If
		LoadBinaryFileNames()
	End Sub

	Public Sub UpdateValues(values As List(Of String))
		EnsureValueCount(values)

		For i As Integer = 0 To values.Count - 1
			Me(i).Value = values(i)
		Next
	End Sub

	Public Function IsPkColumn(columnName As String) As Boolean
		If HasPrimaryKey = False Then Return False
		Return PrimaryKey.Any(Function(item) _
			String.Equals(item, columnName, StringComparison.CurrentCultureIgnoreCase))
	End Function

	Public Function Exists(columnInfo As DumpColumn) As Boolean
		If columnInfo Is Nothing Then Return False
		Return Me.Any(Function(column) _
			DumpColumn.Equals(column, columnInfo))
	End Function

	Public Function Find(columnName As String) As DumpColumn
		If String.IsNullOrWhiteSpace(columnName) Then Return Nothing
		Return Me.FirstOrDefault(Function(column) _
			String.Equals(column.ColumnName, columnName, StringComparison.CurrentCultureIgnoreCase))
	End Function

	Public Overrides Function ToString() As String
		Return DisplayInfo
	End Function

#Region "Protected"
	Protected Overrides Sub InsertItem(index As Integer, item As DumpColumn)
		' Exists compares names ignoring case under the current culture, so Name and NAME collide.
		' Nothing items skip the check.
		If item IsNot Nothing AndAlso
		   Exists(item) Then _
			Throw New InvalidOperationException(String.Format(GlobalStrings.ErrColumnAlreadyAdded, item.ColumnName))
		MyBase.InsertItem(index, item)
	End Sub
#End Region

#Region "Private"
	Private Sub LoadBinaryFileNames()
		BinaryFileNames.Clear()
		' Binary file names come from the dump file's catalog for this table. Finding any marks
		' the table as binary even without Image columns.
		If DumpReader?.DumpFile IsNot Nothing Then
			Dim fileInfos = New DumpBinaryDataCatalog(DumpReader.DumpFile).ListFileNames(TableName)
			If fileInfos IsNot Nothing AndAlso
			   fileInfos.Count > 0 Then
				HasBinaryData = True
				BinaryFileNames.AddRange(fileInfos)
			End If
		End If
	End Sub

	Private Sub EnsureValueCount(values As List(Of String))
		If values Is Nothing Then _
		   Throw New ArgumentNullException(NameOf(values))
		' Update calls must match the current column count, so UpdateColumns has to run first. For
		' example, 3 columns with 4 types throws ArgumentException.
		If values.Count <> Count Then _
			Throw New ArgumentException(GlobalStrings.ErrArraySizeMustMatchCurrentCount,
			                            NameOf(values))
	End Sub
#End Region

End Class
