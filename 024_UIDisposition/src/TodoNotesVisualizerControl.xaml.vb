Partial Public Class TodoNotesVisualizerControl
End Class
