Public Class ImportExportMainControl

  ''' <summary>
  ''' Named fields such as rbImport stay Nothing until InitializeComponent loads the XAML.
  ''' </summary>
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

End Class
