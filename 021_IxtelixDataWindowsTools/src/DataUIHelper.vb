Imports System.Collections.ObjectModel
Imports System.Text
Imports System.Windows

Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools

''' <summary> Data helper class for UI purposes. </summary>
Public Module DataUIHelper
	''' <summary>
	''' {0} receives the schema file path, which may be blank.
	''' </summary>
	Private Const MsgDbdfFileNotFound As String = "Die Datenbankschemadatei ""{0}"" konnte nicht gefunden werden oder wurde nicht angegeben." & vbCrLf & vbCrLf & "Diese wird benötigt um die Abhängigkeiten-Prüfung durchführen zu können."

#Region "Save checks"

	''' <summary> Checks if the specified data is OK and can be saved. Also checks if data is empty and if so asks if data should be deleted. </summary>
	''' <param name="data"> The data to be checked. </param>
	''' <param name="msgTitle"> The title of the message boxes. </param>
	''' <param name="isWindowClosing"> True if window is closing, otherwise false. </param>
	''' <param name="canNotSave"> True if data can not be saved. For example when "Yes" and "No" is not allowed. </param>
	''' <returns> True if data is OK, OK is pressed, no pending changes have been detected or if changes could saved. Otherwise False. </returns>
	Public Function CheckData(ByVal data As IDataRowObject, ByVal msgTitle As String, Optional ByVal isWindowClosing As Boolean = False, Optional ByVal canNotSave As Boolean = False) As Boolean
		Dim errorMsgs As ErrorMsgDictionary
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		' Every dialog shown here uses this title, so a blank title is rejected up front.
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		errorMsgs = data.GetRelErrorMsgs()
		If Not errorMsgs Is Nothing AndAlso errorMsgs.Count > 0 Then
			' Unless the window is closing, errors force an OK-only dialog, so saving over
			' errors is offered only on close. Pressing OK falls to Case Else and returns
			' False.
			If Not isWindowClosing Then canNotSave = True
			Select Case CheckDataMessage(msgTitle, errorMsgs.CreateErrorText(), canNotSave)
				Case MessageBoxResult.Yes ' Yes = Speichern
					' The result of Save is returned as is, so a failed save reports False.
					Return data.Save(False)
				Case MessageBoxResult.No ' No = Abbrechen
					data.Cancel()
					' The user chose to drop the faulty changes, so the caller may continue,
					' for example by closing the window.
					Return True
				Case Else
					Return False
			End Select
		Else
			' CheckIsEmptyRow returns True when an empty row must block. An empty row the user
			' discarded returns False, so CheckData still reports True.
			If CheckIsEmptyRow(data, msgTitle, isWindowClosing) Then Return False
		End If
		'-
		Return True
	End Function

	Public Function CheckData(ByVal data As IDataTableObject, ByVal msgTitle As String, Optional ByVal isWindowClosing As Boolean = False, Optional ByVal canNotSave As Boolean = False) As Boolean
		Dim row As IDataRowObject
		Dim errorMsgs As ErrorMsgDictionary
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		errorMsgs = data.GetRelErrorMsgs()
		If Not errorMsgs Is Nothing AndAlso errorMsgs.Count > 0 Then
			If Not isWindowClosing Then canNotSave = True
			Select Case CheckDataMessage(msgTitle, errorMsgs.CreateErrorText(), canNotSave)
				Case MessageBoxResult.Yes ' Yes = Speichern
					Return data.Save(False)
				Case MessageBoxResult.No ' No = Abbrechen
					data.Cancel()
					Return True
				Case Else
					Return False
			End Select
		Else
			' Rows are checked in index order, and the first empty row that is not discarded
			' stops the loop. Rows that are Nothing are skipped.
			For iRow As Integer = 0 To data.Count - 1
				row = data(iRow)
				If Not row Is Nothing Then
					If CheckIsEmptyRow(row, msgTitle, isWindowClosing) Then Return False
				End If
			Next
		End If
		'-
		Return True
	End Function

	''' <summary> Checks the data row if it is an empty row. If so ask what to do with the row. </summary>
	''' <param name="data"> The data to be checked. </param>
	''' <param name="msgTitle"> The title of the message boxes. </param>
	''' <param name="isWindowClosing"> True if window is closing, otherwise false. </param>
	''' <returns> True if row is empty and no changes have been rejected, otherwise False. </returns>
	Private Function CheckIsEmptyRow(ByVal data As IDataRowObject, ByVal msgTitle As String, ByVal isWindowClosing As Boolean) As Boolean
		Dim msg As String
		Dim msgBtn As MessageBoxButton
		Dim result, msgResult As MessageBoxResult
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		If data.IsEmptyRow Then
			msg = "Ein leerer Datensatz kann nicht gespeichert werden."
			If isWindowClosing Then
				msg &= vbCrLf & vbCrLf
				msg &= "Wollen Sie das hinzufügen rückgängig machen und das Fenster schliessen?"
				msgBtn = MessageBoxButton.YesNo
				' No is the default so that pressing Enter while closing keeps the new row
				' instead of discarding it.
				msgResult = MessageBoxResult.No
			Else
				msgBtn = MessageBoxButton.OK
				msgResult = MessageBoxResult.OK
			End If
			result = MessageBox.Show(msg, msgTitle, msgBtn, MessageBoxImage.Exclamation, msgResult)
			' Only a Yes while closing discards the empty row, and this returns False, so the
			' caller may proceed. Any other answer returns True, and the calling CheckData
			' returns False.
			If isWindowClosing AndAlso result = MessageBoxResult.Yes Then
				data.Cancel()
				Return False
			Else
				Return True
			End If
		Else
			Return False
		End If
	End Function

	''' <summary> Creates and shows a data check message. </summary>
	''' <param name="msgTitle"> The title of the message box. </param>
	''' <param name="errorText"> The error text. </param>
	''' <param name="canNotSave"> True if data can not be saved. For example when "Yes" and "No" is not allowed. </param>
	''' <returns> The message box result. </returns>
	Private Function CheckDataMessage(ByVal msgTitle As String, ByVal errorText As String, ByVal canNotSave As Boolean) As MessageBoxResult
		Dim msg As String
		Dim msgBtn As MessageBoxButton
		Dim msgResult As MessageBoxResult
		'--
		msg = String.Format("Es gibt fehlende oder falsche Eingaben die noch korrigiert werden müssen bevor Sie speichern können:" & vbCrLf & vbCrLf & "{0}", errorText)
		If canNotSave Then
			msgBtn = MessageBoxButton.OK
			msgResult = MessageBoxResult.OK
		Else
			msgBtn = MessageBoxButton.YesNoCancel
			' Cancel is the default, so pressing Enter neither saves faulty data nor discards
			' the changes.
			msgResult = MessageBoxResult.Cancel
			msg += vbCrLf & vbCrLf & "Soll trotzdem gespeichert werden?"
		End If
		Return MessageBox.Show(msg, msgTitle, msgBtn, MessageBoxImage.Exclamation, msgResult)
	End Function

	''' <summary> Tries to save the specified data. </summary>
	''' <param name="data"> The data to be saved. </param>
	''' <param name="msgTitle"> The title of the message box. </param>
	''' <param name="withoutCancelButton"> Show Yes and No button instead of Yes, No and Cancel. </param>
	''' <param name="canNotSave"> True if data can not be saved. For example when "Yes" and "No" is not allowed. </param>
	''' <param name="isWindowClosing"> True if window is closing, otherwise false. </param>
	''' <returns> True if saved, otherwise False. </returns>
	<System.Runtime.CompilerServices.Extension()>
	Public Function TrySave(ByVal data As IDataRowObject, ByVal msgTitle As String, Optional ByVal withoutCancelButton As Boolean = False, Optional ByVal canNotSave As Boolean = False, Optional ByVal isWindowClosing As Boolean = False) As Boolean
		Dim result As MessageBoxResult
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		If Not CheckData(data, msgTitle, isWindowClosing, canNotSave) Then
			Return False
		Else
			If data.HasChanges Then
				result = TrySaveMessage(msgTitle, withoutCancelButton)
				If result = MessageBoxResult.Yes Then ' Yes = Speichern
					Return data.Save(False)
				ElseIf result = MessageBoxResult.No Then ' No = Abbrechen
					data.Cancel()
					' With only Yes and No shown, discarding still returns False. With Yes, No
					' and Cancel, a discard returns True.
					If withoutCancelButton Then
						Return False
					Else
						Return True
					End If
				Else
					Return False
				End If
			Else
				Return True
			End If
		End If
	End Function

	''' <summary> Tries to save the specified data. </summary>
	''' <param name="data"> The data to be saved. </param>
	''' <param name="msgTitle"> The title of the message box. </param>
	''' <param name="withoutCancelButton"> Show Yes and No button instead of Yes, No and Cancel. </param>
	''' <param name="canNotSave"> True if data can not be saved. For example when "Yes" and "No" is not allowed. </param>
	''' <param name="isWindowClosing"> True if window is closing, otherwise false. </param>
	''' <returns> True if saved, otherwise False. </returns>
	Public Function TrySave(ByVal data As IDataTableObject, ByVal msgTitle As String, Optional ByVal withoutCancelButton As Boolean = False, Optional ByVal canNotSave As Boolean = False, Optional ByVal isWindowClosing As Boolean = False) As Boolean
		Dim result As MessageBoxResult
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		If Not CheckData(data, msgTitle, isWindowClosing, canNotSave) Then
			Return False
		Else
			If data.HasChanges Then
				result = TrySaveMessage(msgTitle, withoutCancelButton)
				If result = MessageBoxResult.Yes Then ' Yes = Speichern
					Return data.Save(False)
				ElseIf result = MessageBoxResult.No Then ' No = Abbrechen
					data.Cancel()
					If withoutCancelButton Then
						Return False
					Else
						Return True
					End If
				Else
					Return False
				End If
			Else
				Return True
			End If
		End If
	End Function

	''' <summary> Shows the "Do you want to save?" message. </summary>
	''' <param name="msgTitle"> The title of the message box. </param>
	''' <param name="withoutCancelButton"> Show Yes and No button instead of Yes, No and Cancel. </param>
	''' <returns> Yes for save, No for cancel or Cancel for cancel. </returns>
	Public Function TrySaveMessage(ByVal msgTitle As String, ByVal withoutCancelButton As Boolean) As MessageBoxResult
		Dim msg As String
		Dim btn As MessageBoxButton
		Dim result As MessageBoxResult
		'-
		msg = "Es gibt noch Änderungen die nicht gespeichert wurden." & vbCrLf & vbCrLf & "Möchten Sie die vorgenommenen Änderungen jetzt speichern?"
		If withoutCancelButton Then
			btn = MessageBoxButton.YesNo : result = MessageBoxResult.No
		Else
			btn = MessageBoxButton.YesNoCancel : result = MessageBoxResult.Cancel
		End If
		Return MessageBox.Show(msg, msgTitle, btn, MessageBoxImage.Question, result)
	End Function

#End Region

#Region "Delete methods"

	''' <summary> Deletes the selected data row with message. </summary>
	''' <param name="data"> The data to be deleted. </param>
	''' <param name="msgTitle"> The message title. </param>
	''' <returns> True if deleted, otherwise False. </returns>
	Public Function DeleteWithMsg(ByVal data As IDataRowObject, ByVal msgTitle As String) As Boolean
		Dim msg As String
		Dim depInfos As DependencyInfos
		'-
		If data Is Nothing Then Throw New ArgumentNullException("data")
		If String.IsNullOrWhiteSpace(msgTitle) Then Throw New ArgumentException("Es muss einen Titel angegeben werden", "msgTitle")
		'-
		If String.IsNullOrWhiteSpace(data.DataSet.DbdfFilePath) OrElse Not System.IO.File.Exists(data.DataSet.DbdfFilePath) Then
			MessageBox.Show(String.Format(MsgDbdfFileNotFound, data.DataSet.DbdfFilePath), "Löschen nicht möglich!", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Return False
		Else
			UIServices.SetBusyState()
			'--
			depInfos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(data)
			If depInfos.CanDelete Then
				' Delete entries are removed together with the record, so they are listed in
				' the confirmation before the user agrees.
				Dim deleteInfos As ReadOnlyCollection(Of DependencyInfo) = depInfos.GetDependencyInfosPerAction(DependencyUpdateAction.Delete)
				If deleteInfos.Count > 0 Then
					msg = String.Format("Sind Sie sicher, dass Sie den Eintrag ""{0}"" inklusive der Daten aus den folgenden Bereichen löschen möchten?", data.ToString())
					msg &= vbCrLf & vbCrLf
					msg &= DependencyInfosToText(deleteInfos)
				Else
					msg = String.Format("Sind Sie sicher, dass Sie den Eintrag ""{0}"" löschen möchten?", data.ToString())
				End If
				If MessageBox.Show(msg, msgTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) <> MessageBoxResult.Yes Then Return False
				' Set again after the confirmation dialog, before the dependent data is
				' deleted.
				UIServices.SetBusyState()
				If CanDeleteDependencyDataHelper.DeleteDependencyData(data, depInfos) Then
					Return True
				Else
					Return False
				End If
			Else
				Dim notAllowedInfos As ReadOnlyCollection(Of DependencyInfo) = depInfos.GetDependencyInfosPerAction(DependencyUpdateAction.CanNotDelete)
				Dim setEmptyInfos As ReadOnlyCollection(Of DependencyInfo) = depInfos.GetDependencyInfosPerAction(DependencyUpdateAction.SetEmpty)
				' When deletion is refused, SetEmpty dependencies are listed together with
				' CanNotDelete ones as places where the entry is still used.
				If notAllowedInfos.Count + setEmptyInfos.Count > 0 Then
					msg = String.Format("Der Eintrag ""{0}"" kann nicht gelöscht werden, weil dieser noch in folgenden Bereichen verwendet wird:", data.ToString())
					msg &= vbCrLf & vbCrLf
					msg &= DependencyInfosToText(notAllowedInfos)
					' This newline follows the last CanNotDelete line. It only separates
					' the two lists when both have entries; otherwise it trails.
					msg &= vbCrLf
					msg &= DependencyInfosToText(setEmptyInfos)
				Else
					msg = String.Format("Der Eintrag ""{0}"" kann nicht gelöscht werden.", data.ToString())
				End If
				MessageBox.Show(msg, msgTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
				Return False
			End If
		End If
	End Function

	Private Function DependencyInfosToText(ByVal depInfos As ReadOnlyCollection(Of DependencyInfo)) As String
		Dim sb As StringBuilder
		'--
		If depInfos Is Nothing Then
			' A null or empty list yields "", and the message then ends in blank lines only.
			Return ""
		Else
			If depInfos.Count = 0 Then Return ""
			sb = New StringBuilder()
			For Each depInfo As DependencyInfo In depInfos
				' The line break is inserted only between entries, so the text has no trailing
				' newline.
				If sb.Length > 0 Then sb.AppendLine()
				' Level 1 gets no indent, and each further level adds one tab. For example,
				' Level 3, Caption "A" and RowCount 4 give two tabs followed by "- A (4
				' Zeilen)".
				If depInfo.Level - 1 > 0 Then sb.Append(StrDup(depInfo.Level - 1, vbTab))
				sb.Append("- ")
				sb.Append(depInfo.Caption)
				sb.Append(" (")
				sb.Append(depInfo.RowCount)
				sb.Append(" Zeilen)")
			Next
			Return sb.ToString()
		End If
	End Function

	''' <summary> Tries to delete the selected data row without messages. </summary>
	''' <param name="data"> The data to be deleted. </param>
	''' <returns> True if deleted, otherwise False. </returns>
	Public Function TryDelete(ByVal data As IDataRowObject) As Boolean
		' This runs without a confirmation prompt, and a refused delete returns False
		' silently. The missing schema file is the only case that shows a message box.
		Dim depInfos As DependencyInfos
		'--
		If data Is Nothing Then Throw New ArgumentNullException("data")
		'--
		If String.IsNullOrWhiteSpace(data.DataSet.DbdfFilePath) OrElse Not System.IO.File.Exists(data.DataSet.DbdfFilePath) Then
			MessageBox.Show(String.Format(MsgDbdfFileNotFound, data.DataSet.DbdfFilePath), "Löschen nicht möglich!", MessageBoxButton.OK, MessageBoxImage.Exclamation)
			Return False
		Else
			UIServices.SetBusyState()
			depInfos = CanDeleteDependencyDataHelper.CanDeleteDependencyData(data)
			If depInfos.CanDelete Then
				UIServices.SetBusyState()
				If CanDeleteDependencyDataHelper.DeleteDependencyData(data, depInfos) Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End If
	End Function

#End Region

End Module
