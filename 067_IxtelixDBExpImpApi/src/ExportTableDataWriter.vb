' Streams one table's rows from a data reader into the DumpExportWriter buffer, flushing and
' reporting progress every Nth row. ExportRows resets both intervals through SetVelocity. Before
' each row, RegulateSpeed shrinks them as the expected remainder drops, so the last rows of a
' table are flushed and reported more often. The open reader is handed to the caller through
' setCurrentReader and withdrawn once it is closed.
Imports System.Data.Common
Imports System.Threading

Friend NotInheritable Class ExportTableDataWriter

	''' <summary>
	''' Both intervals start at 100 rows for every table. This must run before the loop, since an
	''' interval of zero would make the Mod checks divide by zero.
	''' </summary>
	Private Sub SetVelocity(crypted As Boolean)

		If crypted Then
			velocityThread = 100
			velocityFile = 100
		Else
			velocityThread = 100
			velocityFile = 100
		End If

	End Sub


	''' <summary>
	''' Intervals only shrink within a table. With 250 expected rows, residue 90 after 160 rows sets
	''' them to 10, and residue 5 after 245 rows sets them to 1.
	''' </summary>
	Private Sub RegulateSpeed(residue As Integer)

		If residue < velocityFile Then
			If residue < 10 Then
				velocityFile = 1
				velocityThread = 1
			Else
				velocityFile = 10
				velocityThread = 10
			End If
		End If

	End Sub


	Friend Sub New(databaseContext As DbExpImpDatabaseContext, dumpWriter As DumpExportWriter)
		Me.databaseContext = databaseContext
		Me.dumpWriter = dumpWriter
	End Sub

	Friend Function ExportRows(table As TableSelectionState,
	                           maxDataForTable As Integer, ByRef countAllData As Integer,
	                           crypted As Boolean, reportProgress As Action(Of Integer),
	                           ct As CancellationToken, setCurrentReader As Action(Of DbDataReader)) As Boolean

		Dim rdr As DbDataReader = Nothing
		Try
			rdr = ReadDataOfTable.GetDataOfTableToDbDataReader(databaseContext, table)
               setCurrentReader?.Invoke(rdr)

               SetVelocity(crypted) 'if encryptio/decryption

			Dim tmpMaxCountData = 0
			Dim countDataToBuffer = 0


               While rdr.Read

                   ct.ThrowIfCancellationRequested()
                   ' countAllData is ByRef and keeps counting across all tables, while
                   ' tmpMaxCountData restarts at zero for each table and drives progress.
                   countAllData += 1

				'Prüfen ob die velocity noch stimmt
				Dim residue = maxDataForTable - tmpMaxCountData
				RegulateSpeed(residue)

                   dumpWriter.BufferValueRow(rdr)

                   countDataToBuffer += 1
				tmpMaxCountData += 1


                   'Die Progress-Information aktualisieren
				If countDataToBuffer Mod velocityThread = 0 AndAlso reportProgress IsNot Nothing Then
					reportProgress(tmpMaxCountData)
				End If

				If countDataToBuffer Mod velocityFile = 0 Then
					dumpWriter.FlushValueRows()
                   End If

                   ct.ThrowIfCancellationRequested()
               End While

               'Ein Rest kann immer bleiben. Daher noch mal schreiben.
               dumpWriter.FlushValueRows()
               Return True
           Finally
               If rdr IsNot Nothing Then rdr.Close()
               setCurrentReader?.Invoke(Nothing)
           End Try
       End Function

	Private ReadOnly databaseContext As DbExpImpDatabaseContext
	Private ReadOnly dumpWriter As DumpExportWriter
	Private velocityThread As Integer 'Reagiert in jedem x-ten Datensatz
	Private velocityFile As Integer 'Schreibt in der Datei immer in jedem x-ten Datensatz

End Class
