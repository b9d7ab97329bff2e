' Shows a Crystal Reports document inside a WPF control. The constructor applies the configured
' theme and then builds the XAML content. When the control loads, it gives the viewer its hosting
' window as owner, and a `Report` in the DataContext decides whether the print button is shown.
' `ReportSource` reads and writes the document on the viewer core directly.
Imports System.Windows
Imports SAPBusinessObjects.WPF.Viewer
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Imports Ixtelix.Windows.Tools
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api

Partial Friend Class ReportDisplayControl

    Sub New()

        ' The theme is applied before InitializeComponent, so the XAML content is built after the
        ' theme is already on the control.
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()

    End Sub
    Private Sub ReportDisplayControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        'die fensterverwaltung des crystalreportsviewers wird von winforms erledigt
        'Quelle: https://stackoverflow.com/questions/14515220/how-to-add-parent-window-for-crystal-reports-viewer-in-wpf-host
        crViewer.Owner = UIHelper.GetWindow(Me)
        ' If the DataContext is Nothing or not a `Report`, the print button keeps the viewer's
        ' default setting.
        Dim rep = TryCast(DataContext, Report)
        If rep IsNot Nothing Then
            crViewer.ShowPrintButton = rep.Manager.CrRptShowPrintButton
        End If
    End Sub

    ''' <summary>
    ''' This property stores no document of its own, so every get and set goes through to the viewer
    ''' core.
    ''' </summary>
    Public Property ReportSource() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Get
            Return crViewer.ViewerCore.ReportSource
        End Get
        Set(ByVal value As CrystalDecisions.CrystalReports.Engine.ReportDocument)
            crViewer.ViewerCore.ReportSource = value
        End Set
    End Property

End Class
