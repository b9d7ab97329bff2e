Imports Ixtelix.ReportServer.Api
Friend Class ReportPropertiesControl

    Public Sub New()

        ' Runs before InitializeComponent, so the theme is set before the layout loads.
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
