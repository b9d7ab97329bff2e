''' <summary>
''' A default-initialised instance has ValueList and Values as Nothing. Only the constructor
''' guarantees both are set.
''' </summary>
Friend Structure DumpValueRow
	''' <summary>
	''' Returns a new instance of <see cref="DumpValueRow"/>.
	''' </summary>
	Public Sub New(lineNbr As Integer,
				   lineType As Char,
				   valueList As List(Of String))
		Me.LineNbr = lineNbr
		Me.LineType = lineType
		' A Nothing list becomes empty. Values is built once from it, so later changes to
		' ValueList do not show up in Values.
		Me.ValueList = If(valueList, New List(Of String))
		Me._Values = Me.ValueList.Select(Function(value) _
			New DumpValue(value)).ToList
	End Sub

	''' <summary>
	''' Represents the line number within the dump file to which
	''' this instance belongs.
	''' </summary>
	Public ReadOnly Property LineNbr As Integer

	Public ReadOnly Property LineType As Char

	Public ReadOnly Property ValueList As List(Of String)

	Private ReadOnly _Values As IReadOnlyList(Of DumpValue)

	''' <summary>
	''' The <see cref="DumpValue"/> instances within this row.
	''' </summary>
	Public ReadOnly Property Values As IReadOnlyList(Of DumpValue)
		Get
			Return Me._Values
		End Get
	End Property

End Structure
