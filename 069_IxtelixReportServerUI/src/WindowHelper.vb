Imports System.Windows.Media.Imaging

Module WindowHelper

#Region " Properties "

	''' <summary>
	''' Shared by all windows. While it is Nothing, each window keeps its default icon.
	''' </summary>
	Public Property SpecialWindowIcon As BitmapImage

#End Region ' Properties

End Module
