''' <summary>
''' An item shown on the dashboard's timelines: the disposition orders, short dispositions and
''' to-dos of Api.Disposition implement it.
''' </summary>
Public Interface ISchedulableEvent
    Property FromDate As DateTime
    Property ToDate As DateTime
    ReadOnly Property DisplayText As String
End Interface
