''' <summary>
''' Code-behind whose constructor only builds its XAML-defined content.
''' </summary>
Public Class WasteTypeControl

    Public Sub New()

        InitializeComponent()
    End Sub

End Class
