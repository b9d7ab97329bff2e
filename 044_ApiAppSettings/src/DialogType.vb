''' <summary>
''' Numbers the kinds of dialog, from None (0) to Font (6).
''' </summary>
Public Enum DialogType As Integer
	None = 0
	Path = 1
	File = 2
	Printer = 3
	[Date] = 4
	Color = 5
	Font = 6
End Enum
