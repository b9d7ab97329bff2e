' Optional hooks invoked during export: table start and current-reader handoff.
Imports System.Data.Common

Friend NotInheritable Class ExportTaskCallbacks

	Friend Property ReportTable As Action(Of String, Integer, Integer, Integer)

	Friend Property SetCurrentDataReader As Action(Of DbDataReader)

End Class
