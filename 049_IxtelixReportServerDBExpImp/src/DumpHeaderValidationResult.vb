' Holds the outcome of a dump header check, with no setters: the mode read from the header, the
' header when one is supplied, and the collected warnings.
Imports Ixtelix.DBExpImp.Api

''' <summary>
''' Ergebnis der ReportServer-Prüfung eines Dump-Headers.
''' </summary>
Public NotInheritable Class DumpHeaderValidationResult
	Private _Mode As ExportMode
	Private _Header As DumpHeader
	Private _Warnings As IReadOnlyList(Of String)

	''' <summary>
	''' This form leaves Header as Nothing; DumpHeaderValidator uses it, and DbExpImpIntegration
	''' later rebuilds the result with the header.
	''' </summary>
	Public Sub New(mode As ExportMode, warnings As IEnumerable(Of String))
		Me.New(mode, Nothing, warnings)
	End Sub

	Public Sub New(mode As ExportMode, header As DumpHeader, warnings As IEnumerable(Of String))
		_Mode = mode
		_Header = header
		' The warnings are copied into a new list, so later changes to the source don't show here;
		' Nothing becomes an empty list.
		_Warnings = New List(Of String)(If(warnings, Array.Empty(Of String)()))
	End Sub

	Public ReadOnly Property Mode As ExportMode
		Get
			Return _Mode
		End Get
	End Property

	Public ReadOnly Property Header As DumpHeader
		Get
			Return _Header
		End Get
	End Property

	Public ReadOnly Property Warnings As IReadOnlyList(Of String)
		Get
			Return _Warnings
		End Get
	End Property

End Class
