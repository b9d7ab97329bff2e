''' <summary>
''' Kleines Fenster neben dem Mauszeiger, das beim Ziehen zeigt, was gezogen wird (Bild und Text).
''' </summary>
Partial Public Class RowDragDropPopup

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
