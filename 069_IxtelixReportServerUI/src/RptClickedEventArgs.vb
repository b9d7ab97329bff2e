Imports System.Windows
Imports Ixtelix.ReportServer.Api

''' <summary>
''' Data of a report click event (RptClickedEventHandler): the report that was clicked.
''' </summary>
Public Class RptClickedEventArgs
    Inherits RoutedEventArgs

    Public Sub New(routedEvent As RoutedEvent, report As Report)
        MyBase.New(routedEvent)
        Me.Report = report
    End Sub

    Public ReadOnly Property Report As Report

End Class
