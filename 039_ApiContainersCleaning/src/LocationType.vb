''' <summary>
''' The values of <see cref="ToursAdr.LocationType"/>.
''' </summary>
Public Enum LocationType
    ''' <summary>Einfacher Standort, Container können eingegeben werden.</summary>
    Simple = 1
    ''' <summary>Sammelstandort, von dem aus an mehrere Leerungsorte geleert wird.</summary>
    CollectionSite = 2
    ''' <summary>Leerungsort (Ladestandort) eines Sammelstandorts; seine Container stehen beim Sammelstandort.</summary>
    LoadPlace = 3
End Enum

''' <summary>
''' The name 028 uses for a location type (ContainerTrackingViewModel).
''' </summary>
Public Enum LocationTypeEnum
    ''' <summary>Leerungsort eines Sammelstandorts, the only type that names a collection site: LocationType.LoadPlace.</summary>
    Coll = LocationType.LoadPlace
End Enum
