''' <summary>
''' Editable, read-only or hidden display of a setting; values are explicit integers.
''' </summary>
Public Enum AccessType As Integer
	Show_Enable = 0
	Show_Disable = 1
	Hidden = 2
End Enum
