''' <summary>
''' Its XAML holds only an empty grid, so it shows nothing.
''' </summary>
Public Class FinanceDataUserControl

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub


End Class
