Imports System.Windows.Media.Imaging

Module WindowHelper

#Region " Properties "

	''' <summary>
	''' Shared by all windows. While it is Nothing, each window keeps its default icon.
	''' </summary>
	Public Property SpecialWindowIcon As BitmapImage

#End Region ' Properties

	''' <summary>
	''' Closes the open windows of the report server (previews, parameter and definition windows),
	''' e.g. before an export or import; with all, every window of the program but its main window.
	''' </summary>
	Friend Sub CloseWindows(all As Boolean)
		If System.Windows.Application.Current Is Nothing Then Return
		For Each win As System.Windows.Window In System.Windows.Application.Current.Windows.Cast(Of System.Windows.Window).ToList()
			If win Is System.Windows.Application.Current.MainWindow Then Continue For
			If all OrElse win.GetType().Assembly Is GetType(WindowHelper).Assembly Then win.Close()
		Next
	End Sub

End Module
