''' <summary>Parts of an hour in the daily view (1, 2 or 4 cells an hour).</summary>
Public Enum HourSubdivision
    None = 1
    Half = 2
    Quarter = 4
End Enum

''' <summary>Parts of a day in the weekly view (1, 2 or 4 cells a day).</summary>
Public Enum DaySubdivision
    None = 1
    HalfDay = 2
    QuarterDay = 4
End Enum
