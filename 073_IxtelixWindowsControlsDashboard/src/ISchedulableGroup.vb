''' <summary>
''' A group of the dashboard (one timeline row per group of DashBoardControl.GroupsSource).
''' </summary>
Public Interface ISchedulableGroup
End Interface
