''' <summary>
''' Wraps one raw field string. ToString returns it unchanged, including Nothing.
''' </summary>
Friend Structure DumpValue
	''' <summary>
	''' Returns a new instance of <see cref="DumpValue"/>.
	''' </summary>
	Public Sub New(value As String)
		Me.Value = value
	End Sub

	Public ReadOnly Property Value As String

	Public Overrides Function ToString() As String
		Return Me.Value
	End Function
End Structure
