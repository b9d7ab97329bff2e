''' <summary>
''' A choice of time span; Custom is zero, so it is the default value.
''' </summary>
Public Enum TimePeriod
  Custom = 0
  Day = 1
  Week = 2
  Month = 3
End Enum
