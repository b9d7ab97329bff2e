' Describes one column of a dump table: its position, owning table, name, raw type text and the
' current row's value. SetDataType parses the type into a DumpDataTypeString, which IsBinary
' reads. Equals treats two columns with the same name, ignoring case, as equal, and DumpTable
' relies on this to reject duplicates.
Imports Ixtelix.Data.Info

Friend Class DumpColumn
	Friend Sub New(dumpTable As DumpTable,
	               columnName As String,
	               index As Integer)
		If dumpTable Is Nothing Then Throw New ArgumentNullException("dumpTable")
		If String.IsNullOrWhiteSpace(columnName) Then Throw New ArgumentNullException("columnName")
		If index < 0 Then Throw New ArgumentException(GlobalStrings.ErrIndexMustNotBeNegative,
		                                              "index")
		_Index = index
		_DumpTable = dumpTable
		Me.ColumnName = columnName
	End Sub

	Public ReadOnly Property Index As Integer

	Public ReadOnly Property DumpTable As DumpTable

	''' <summary>
	''' The original column name of the dump file.
	''' </summary>
	Public Property ColumnName As String

	Public Property DumpDataTypeString As DumpDataTypeString

	Public Property DataType As String

	Public Property Value As String

	Public ReadOnly Property IsBinary As Boolean
		Get
			Return Me.DumpDataTypeString IsNot Nothing AndAlso
				   Me.DumpDataTypeString.IdDataType = AtDataType.Image
		End Get
	End Property
	''' <summary>
	''' An unknown type (IdDataType None) falls back to VarChar with the parsed character maximum.
	''' DataType still keeps the raw text for ToString.
	''' </summary>
	Friend Sub SetDataType(value As String)
		If String.IsNullOrWhiteSpace(value) Then Throw New ArgumentNullException(NameOf(value))
		Dim dts As DumpDataTypeString = New DumpDataTypeString(value)
		If dts.IdDataType = AtDataType.None Then
			dts = New DumpDataTypeString(AtDataType.VarChar, dts.CharacterMax)
		End If
		Me.DumpDataTypeString = dts
		Me.DataType = value
	End Sub

	Public Overrides Function ToString() As String
		Dim valueEntry As String = If(String.IsNullOrWhiteSpace(Me.Value),
		                              String.Empty,
		                              $" (Value: {Me.Value})")
		' With ColumnName "Id", DataType "int" and Value "7" this gives "Id {int} (Value: 7)". The
		' value part is dropped when Value is blank.
		Return $"{Me.ColumnName} {{{Me.DataType}}}{valueEntry}"
	End Function
	Public Overrides Function Equals(obj As Object) As Boolean
		' Only objects of exactly the same runtime type can match. Matching then falls to the
		' shared overload, which compares names only.
		If obj Is Nothing OrElse
		   Me.GetType.Equals(obj.GetType) = False Then Return False
		Return Equals(Me, DirectCast(obj, DumpColumn))
	End Function

	Public Shared Overloads Function Equals(objA As DumpColumn, objB As DumpColumn) As Boolean
		If objA Is Nothing Then Return objB Is Nothing
		If objB Is Nothing Then Return False
		Return String.Equals(objA.ColumnName, objB.ColumnName, StringComparison.CurrentCultureIgnoreCase)
	End Function

End Class
