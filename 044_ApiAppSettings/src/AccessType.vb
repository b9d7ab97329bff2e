''' <summary>
''' Editable, read-only or hidden display of a setting; values are explicit integers.
''' </summary>
Public Enum AccessType As Integer
	Show_Enable = 0
	Show_Disable = 1
	Hidden = 2
	' A module the licence grants (038 CheckLicense): shown and enabled, as 082 reads it.
	Visible = Show_Enable
	' A licensed module whose controls take their access from tblLicenseModuleAccess (006 menu).
	TableAccess = Show_Enable
	' No access row stored for the element and module.
	Unknown = -1
End Enum
