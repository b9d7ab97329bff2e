Imports System.Collections.ObjectModel
Imports System.Windows.Media

''' <summary>
''' One row of the dashboard: the events of one group, or the ungrouped events (Group Nothing,
''' with a brush of their own).
''' </summary>
Public Class Timeline
    Public Sub New(group As ISchedulableGroup)
        Me.Group = group
    End Sub

    Public Sub New(brush As SolidColorBrush)
        Me.Brush = brush
    End Sub

    Public ReadOnly Property Group As ISchedulableGroup
    Public ReadOnly Property Brush As SolidColorBrush
    Public ReadOnly Property Events As New ObservableCollection(Of ISchedulableEvent)
End Class
