' A WPF settings panel that edits a DashboardParam taken from its DataContext. The combo boxes get
' fixed item lists, built lazily and filled in the constructor. Each button handler opens a font,
' color or print dialog and writes the chosen value back to the parameter object, or clears that
' value. The Param property caches the cast DataContext, and the DataContextChanged handler drops
' the cache so the next read picks up the new object. Saving restarts the refresh timer of the
' hosting window's view model with the parameter's refresh rate.
Imports Api.Disposition
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports Ixtelix.Windows.Tools
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Drawing.Printing
Imports Ixtelix.Windows.Controls.FontSelector
Imports Ixtelix.Windows.Controls.Core

Public Class DashboardParametersControl

	''' <summary>
	''' Cache for Param. Nothing means either "not read yet" or "DataContext is not a
	''' DashboardParam", so a failed cast is retried on every access.
	''' </summary>
	Private _param As DashboardParam
	Private _days As List(Of EnumItem)
	Private _hourSubdivisions As List(Of EnumItem)
	Private _daySubdivisions As List(Of EnumItem)

	Public Sub New()
		' This call is required by the designer.
		InitializeComponent()
		' Reading these properties here builds the lists at construction time; the weekly and
		' monthly boxes share one list instance.
		cbxDailySplittingRange.ItemsSource = HourSubdivisions
		cbxWeeklySplittingRange.ItemsSource = DaySubdivisions
		cbxMonthlySplittingRange.ItemsSource = DaySubdivisions
		cbxWeekStartsAt.ItemsSource = Days
		' Add any initialization after the InitializeComponent() call.

	End Sub

	Private ReadOnly Property Days As List(Of EnumItem)
		Get
			If _days Is Nothing Then
				_days = New List(Of EnumItem)
				_days.Add(New EnumItem With {.Value = 1, .DisplayText = DispositionStrings.CbxItemMonday})
				_days.Add(New EnumItem With {.Value = 2, .DisplayText = DispositionStrings.CbxItemTuesday})
				_days.Add(New EnumItem With {.Value = 3, .DisplayText = DispositionStrings.CbxItemWednesday})
				_days.Add(New EnumItem With {.Value = 4, .DisplayText = DispositionStrings.CbxItemThursday})
				_days.Add(New EnumItem With {.Value = 5, .DisplayText = DispositionStrings.CbxItemFriday})
				_days.Add(New EnumItem With {.Value = 6, .DisplayText = DispositionStrings.CbxItemSaturday})
				' Sunday carries 0 and comes last, so the box lists Monday to Sunday while the
				' values 0 to 6 follow the .NET DayOfWeek numbering, where Sunday is 0.
				_days.Add(New EnumItem With {.Value = 0, .DisplayText = DispositionStrings.CbxItemSunday})
			End If
			Return (_days)
		End Get
	End Property

	Private ReadOnly Property HourSubdivisions As List(Of EnumItem)
		Get
			If _hourSubdivisions Is Nothing Then
				_hourSubdivisions = New List(Of EnumItem)
				_hourSubdivisions.Add(New EnumItem With {.Value = 1, .DisplayText = DispositionStrings.CbxItemNone})
				_hourSubdivisions.Add(New EnumItem With {.Value = 2, .DisplayText = DispositionStrings.CbxItemHalf})
				_hourSubdivisions.Add(New EnumItem With {.Value = 4, .DisplayText = DispositionStrings.CbxItemQuarter})
			End If
			Return _hourSubdivisions
		End Get
	End Property

	Private ReadOnly Property DaySubdivisions As List(Of EnumItem)
		Get
			' Holds the same values and texts as HourSubdivisions, but as a separate list
			' instance.
			If _daySubdivisions Is Nothing Then
				_daySubdivisions = New List(Of EnumItem)
				_daySubdivisions.Add(New EnumItem With {.Value = 1, .DisplayText = DispositionStrings.CbxItemNone})
				_daySubdivisions.Add(New EnumItem With {.Value = 2, .DisplayText = DispositionStrings.CbxItemHalf})
				_daySubdivisions.Add(New EnumItem With {.Value = 4, .DisplayText = DispositionStrings.CbxItemQuarter})
			End If
			Return _daySubdivisions
		End Get
	End Property

	Public ReadOnly Property Param As DashboardParam
		Get
			' The result is stored only when the cast succeeds, because TryCast yields Nothing for
			' any other DataContext type.
			If _param Is Nothing Then _param = TryCast(DataContext, DashboardParam)
			Return _param
		End Get
	End Property

	Private Sub DashboardParametersControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
		' Without this reset, the handlers would keep writing into the previous DashboardParam
		' after the DataContext is swapped.
		_param = Nothing
	End Sub

	'*******************************  Dashboard Tab  *******************************
	Private Sub btnDashboardFont_Click(sender As Object, e As RoutedEventArgs) Handles btnDashboardFont.Click
		If Param IsNot Nothing Then

			Dim fontWindow As New ColorFontWindow(True, True, True)
			' With no saved font, the dialog starts from DashboardParam.DefaultFontInfo. That
			' default is stored only if the user confirms with OK.
			If Param.DashboardFontSettings Is Nothing Then
				fontWindow.Font = DashboardParam.DefaultFontInfo
			Else
				fontWindow.Font = Param.DashboardFontSettings
			End If

			Dim wasOkButtonPressed As Boolean? = fontWindow.ShowDialog()
			' ShowDialog returns a Boolean?; a Nothing or False result, such as a cancelled
			' dialog, counts as False here, so nothing is stored.
			If wasOkButtonPressed Then

				Param.DashboardFontSettings = fontWindow.Font

			End If

		End If
	End Sub

	Private Sub btnDeleteDashboardFont_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteDashboardFont.Click
		If Param IsNot Nothing Then
			Param.DashboardFontSettings = Nothing
		End If
	End Sub

	Private Sub btnTodoNotesColor_Click(sender As Object, e As RoutedEventArgs) Handles btnTodoNotesColor.Click
		If Param IsNot Nothing Then
			Using colorDialog As New System.Windows.Forms.ColorDialog
				' Colors are kept as the string form of the signed ARGB integer; opaque red, for
				' example, is saved as "-65536" and turned back by CInt. A blank value leaves the
				' dialog at its own default color.
				If Param.TodoNotesColor IsNot Nothing AndAlso
						Not String.IsNullOrWhiteSpace(Param.TodoNotesColor.ToString) Then
					colorDialog.Color = System.Drawing.Color.FromArgb(CInt(Param.TodoNotesColor))
				End If
				If colorDialog.ShowDialog = Forms.DialogResult.OK Then
					Param.TodoNotesColor = colorDialog.Color.ToArgb.ToString
				End If
			End Using
		End If
	End Sub

	Private Sub btnDeleteTodoNotesColor_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteTodoNotesColor.Click
		If Param IsNot Nothing Then
			' The to-do color is cleared to Nothing, whereas the day and weekend colors below are
			' reset to "-1". That string passes the blank check, so the next dialog opens on the
			' color CInt("-1") produces.
			Param.TodoNotesColor = Nothing
		End If
	End Sub

	Private Sub btnCurrentDayColor_Click(sender As Object, e As RoutedEventArgs) Handles btnCurrentDayColor.Click
		If Param IsNot Nothing Then
			Using colorDialog As New System.Windows.Forms.ColorDialog
				If Param.DayColor IsNot Nothing AndAlso
						Not String.IsNullOrWhiteSpace(Param.DayColor.ToString) Then
					colorDialog.Color = System.Drawing.Color.FromArgb(CInt(Param.DayColor))
				End If
				If colorDialog.ShowDialog = Forms.DialogResult.OK Then
					Param.DayColor = colorDialog.Color.ToArgb.ToString
				End If
			End Using
		End If
	End Sub

	Private Sub btnDeleteCurrentDayColor_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteCurrentDayColor.Click
		If Param IsNot Nothing Then
			Param.DayColor = "-1"
		End If
	End Sub

	Private Sub btnWeekendColor_Click(sender As Object, e As RoutedEventArgs) Handles btnWeekendColor.Click
		If Param IsNot Nothing Then
			Using colorDialog As New System.Windows.Forms.ColorDialog
				If Param.WeekendColor IsNot Nothing AndAlso
						Not String.IsNullOrWhiteSpace(Param.WeekendColor.ToString) Then
					colorDialog.Color = System.Drawing.Color.FromArgb(CInt(Param.WeekendColor))
				End If
				If colorDialog.ShowDialog = Forms.DialogResult.OK Then
					Param.WeekendColor = colorDialog.Color.ToArgb.ToString
				End If
			End Using
		End If
	End Sub

	Private Sub btnDeleteWeekendColor_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteWeekendColor.Click
		If Param IsNot Nothing Then
			Param.WeekendColor = "-1"
		End If
	End Sub

	Private Sub btnPrinterSettings_Click(sender As Object, e As RoutedEventArgs) Handles btnPrinterSettings.Click
		If Param IsNot Nothing Then

			Using printsetting As New System.Windows.Forms.PrintDialog
				If Param.DefPrinterSettings Is Nothing Then
					' A new PrinterSettings starts from the system's default printer, because no
					' settings have been stored yet.
					printsetting.PrinterSettings = New PrinterSettings
				Else
					printsetting.PrinterSettings = Param.DefPrinterSettings
				End If

				If printsetting.ShowDialog = Forms.DialogResult.OK Then
					' The dialog's PrinterSettings object itself is kept after the dialog is
					' disposed; when settings already existed, this is the same instance that was
					' passed in.
					Param.DefPrinterSettings = printsetting.PrinterSettings
				End If
			End Using

		End If
	End Sub

	Private Sub btnDeletePrinter_Click(sender As Object, e As RoutedEventArgs) Handles btnDeletePrinter.Click
		If Param IsNot Nothing Then
			Param.DefPrinterSettings = Nothing
		End If
	End Sub

	Private Sub ctrlEditButtons_SaveButtonClick(sender As Object, e As CancelRoutedEventArgs) Handles ctrlEditButtons.SaveButtonClick
		' The timer is stopped before the interval changes and then started again, so the new
		' RefreshRate (in seconds) takes effect right away. Nothing happens when the control has
		' no window or no DashboardParam.
		Dim wnd = UIHelper.GetWindow(Me)
		If wnd IsNot Nothing AndAlso Param IsNot Nothing Then
			Dim model = TryCast(wnd.DataContext, DispositionDashboardViewModel)
			model.StopTimer()
			model.IntervalInSeconds = Param.RefreshRate
			model.StartTimerToUpdateDashBoard()
		End If
	End Sub

End Class
