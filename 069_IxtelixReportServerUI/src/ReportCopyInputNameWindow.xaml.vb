' Confirms the file name of a report about to be pasted. OK checks whether the DataContext
' report's file already exists, asks before overwriting it, and closes the dialog by setting
' DialogResult. Size and position are restored on Initialized and saved on Closing through
' WinStateSaver.
#Region " Imports "

Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Tools
Imports Ixtelix.ReportServer.Api
Imports System.IO

#End Region '		 Imports

Public Class ReportCopyInputNameWindow

#Region " Constructors "

	Public Sub New()
		' Applied before InitializeComponent, so the theme is in place before the XAML content
		' loads.
		ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.

	End Sub

#End Region ' Constructors

#Region " Properties "

	Private ReadOnly Property Report As Report
		Get
			Return TryCast(DataContext, Report)
		End Get
	End Property

#End Region ' Properties

#Region " Methods "

	Public Sub DoesReportExists(rptForPaste As Report)
		If IO.File.Exists(rptForPaste.ReportPath) = True Then
			' No is the default answer. It returns focus to the name box and leaves the dialog
			' open, Yes deletes the existing file and closes with True, and Cancel closes with
			' False.
			Select Case MessageBox.Show(String.Format(RptSrvUIStrings.MsgQstnOverwriteExistingReportFile, rptForPaste.ReportFileName), RptSrvUIStrings.MsgTitleReportExists, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.No)
				Case MessageBoxResult.Yes
					IO.File.Delete(Report.ReportPath)
					Me.DialogResult = True
				Case MessageBoxResult.No
					Me.txtBoxRptFileName.Focus()
				Case MessageBoxResult.Cancel
					Me.DialogResult = False
			End Select
		Else
			' No file exists at that path, so the name is accepted at once.
			Me.DialogResult = True
		End If

	End Sub

	Private Sub Window_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
		If WindowHelper.SpecialWindowIcon IsNot Nothing Then
			Me.Icon = WindowHelper.SpecialWindowIcon
		End If
		WinStateSaver.Current.GetWindowSizeAndPosition(Me)
	End Sub

	Private Sub Window_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
		WinStateSaver.Current.SetWindowSizeAndPosition(Me)
	End Sub

	Private Sub BtnOk_Click(sender As Object, e As RoutedEventArgs)
		DoesReportExists(Report)
	End Sub

	Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs)
		Me.Close()
	End Sub

#End Region ' Methods

End Class
