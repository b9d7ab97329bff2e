' Edits one ParameterType, which it takes as its DataContext, and fills the two combo boxes with
' their fixed lists when the control is initialized. Each time the parameter type selection or the
' DataContext changes, the control checks ParType. The application type combo is enabled only for
' Variable. For any other value it is disabled and AppType is reset to 0. The whole control is
' disabled while there is no DataContext.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data.Extensions
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Data.Core
Imports Ixtelix.ReportServer.Api.HardCodedLists
Imports System.ComponentModel

Friend Partial Class RptParamTypeDetailsControl

#Region "Props"

    Private ReadOnly Property ParameterType As ParameterType
        Get
            ' TryCast gives Nothing when DataContext is empty or holds some other type, so each
            ' user of this property checks for Nothing first.
            Return TryCast(DataContext, ParameterType)
        End Get
    End Property

#End Region

#Region "Loaded"

    Private Sub RptParameterTypeDetailsControl_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        cboParType.ItemsSource = ParTypes
        cboAppType.ItemsSource = AppTypes
    End Sub

#End Region

#Region "Eventhandling"

    Private Sub cboParType_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboParType.SelectionChanged
        DisableEnableCoboAppType()
    End Sub

#End Region

#Region "Methods"

    Private Sub DisableEnableCoboAppType()
        If Not ParameterType Is Nothing Then
            If ParameterType.ParType = ParType.Variable Then
                cboAppType.IsEnabled = True
            Else
                cboAppType.IsEnabled = False
                ' Clearing AppType here means a non-Variable parameter never keeps the application
                ' type it had before the switch.
                ParameterType.AppType = 0
            End If
        End If
    End Sub

    Private Sub RptParamTypeDetailsControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Running this on every DataContext change makes the combo state match the newly bound
        ' item, even if no selection change follows.
        DisableEnableCoboAppType()
        If DataContext Is Nothing Then
            IsEnabled = False
        Else
            IsEnabled = True
        End If
    End Sub

#End Region

    ''' <summary>
    ''' The theme is applied before InitializeComponent, so it is already set when the XAML content
    ''' is created.
    ''' </summary>
    Public Sub New()

        'Haal uit de ingestelde UserSettings de laatst gekozen thema
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)

        ' Deze aanroep is vereist door de ontwerpfunctie.
        InitializeComponent()

        ' Voeg eventuele initialisaties toe na de InitializeComponent() aanroep.

    End Sub

End Class
