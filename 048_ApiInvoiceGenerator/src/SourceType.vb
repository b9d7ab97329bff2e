''' <summary>
''' Kinds of source records, with None as zero for "no source".
''' </summary>
Friend Enum SourceType
	None = 0
	Cleaneds = 1
	WasteDatas = 2
	ObjectItem = 3
End Enum
