''' <summary>
''' Explicit values are 100 apart, and None is 0.
''' </summary>
Public Enum DispoGroupType
	None
	Vehicles=100
	Drivers=200
	DispoOrderTypes=300
	' 024 names the entries of the groups 100 and 200 (InternalGroupCode) by these names; the
	' dispatch orders are filtered by VehiclesKey or DriversKey alike.
	VehicleGroups=Vehicles
	DriverGroups=Drivers
End Enum

''' <summary>
''' The values are implicit (0, 1, 2), so inserting a member renumbers the ones after it.
''' </summary>
Public Enum EntryType
	None
	ObjectItem
	Article
End Enum
