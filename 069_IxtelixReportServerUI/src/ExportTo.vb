''' <summary>
''' Export targets; None, as member zero, is the default of any unset value.
''' </summary>
Public Enum ExportTo
	None
	PDF
	ExcelData
	ExcelFormatted
	Word
	CSV
	Text
End Enum
