Partial Public Class InvoiceTextsControl
#Region " Methods "
#Region " Public "
    ''' <summary>
    ''' InitializeComponent must run first so that the named text fields exist.
    ''' </summary>
    Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
#End Region
#End Region
End Class
