Imports Api.Disposition
Imports Ixtelix.Windows.Controls.Dashboard
Imports Ixtelix.Windows.Controls.Dashboard.Events
Imports Ixtelix.Data
Imports Api.CrmDms
Imports Ixtelix.Windows.Tools
''' <summary>
''' Interaktionslogik für DispositionDashboardMainControl.xaml
''' </summary>
Partial Public Class DispositionDashboardMainControl


End Class
