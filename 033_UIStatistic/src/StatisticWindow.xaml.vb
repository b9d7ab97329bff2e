''' <summary>
''' Editor of the recycling-statistic kiosks: the devices in the list, the current one in
''' RecStatisticDetailsControl; new, save, cancel and delete through StatisticViewModel.
''' </summary>
Partial Public Class StatisticWindow

End Class
