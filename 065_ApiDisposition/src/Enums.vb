''' <summary>
''' Explicit values are 100 apart, and None is 0.
''' </summary>
Public Enum DispoGroupType
	None
	Vehicles=100
	Drivers=200
	DispoOrderTypes=300
End Enum

''' <summary>
''' The values are implicit (0, 1, 2), so inserting a member renumbers the ones after it.
''' </summary>
Public Enum EntryType
	None
	ObjectItem
	Article
End Enum
