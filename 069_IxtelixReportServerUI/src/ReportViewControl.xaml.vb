' Hosts the XAML for a single report view and applies the theme first; View is the DataContext as
' a View, or Nothing if it is some other type.
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Api.Common
Imports System.ComponentModel
Imports Ixtelix.Windows.Controls.Core

Class ReportViewControl


    Public Sub New()
        Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        Call InitializeComponent()
    End Sub

    Private ReadOnly Property View As View
        Get
            Return TryCast(DataContext, View)
        End Get
    End Property

End Class
