''' <summary>
''' Editable, read-only or hidden display of a setting; values are explicit integers.
''' </summary>
Public Enum AccessType As Integer
	Show_Enable = 0
	Show_Disable = 1
	Hidden = 2
	' No access row stored for the element and module.
	Unknown = -1
End Enum
