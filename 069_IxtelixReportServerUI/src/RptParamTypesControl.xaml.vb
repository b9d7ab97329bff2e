' Provides a grid-and-details editor for a ParameterTypes collection, which it takes as its
' DataContext. The New button reuses an existing row whose AppVarName is empty instead of adding
' another. Otherwise it calls AddNew, selects the row and moves focus into the details control.
' While that edit is open the extra buttons are disabled, and the Save and Cancel handlers enable
' them again. Delete asks for confirmation, removes the item, saves at once and calls
' InitVariables(True) on the manager, the same call Save makes.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Core.DataTableObjectExtensions
Imports Ixtelix.Data.Extensions
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.UI.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Windows.UI


Friend Partial Class RptParamTypesControl

#Region "Props"

    Private ReadOnly Property ParameterTypes As ParameterTypes
        Get
            Return TryCast(DataContext, ParameterTypes)
        End Get
    End Property

#End Region

#Region "Methods"

    Private Sub SetFocusOnSelectedCell()
        ' Takes the cell in column 0 of the selected row. If GetCell returns Nothing, focus is
        ' left unchanged.
        Dim cell As DataGridCell = DataGridExtensions.GetCell(edgParamTypes, edgParamTypes.SelectedIndex, 0)
        If Not cell Is Nothing Then
            cell.Focus()
        End If
    End Sub

#End Region

#Region "Eventhandling"

    Private Sub ctrlEditButtons_NewButtonClick(sender As Object, e As RoutedEventArgs) Handles ctrlEditButtons.NewButtonClick
        If Not ParameterTypes Is Nothing Then
            ' Stays disabled until the Save or Cancel handler runs.
            ctrlExtraButtons.IsEnabled = False
            'Controleer dat er nog geen lege row 
            For Each par As ParameterType In edgParamTypes.Items
                ' An empty AppVarName marks an unfinished new row. Pressing New twice therefore
                ' adds one row, and the second press just selects that row again.
                If par.AppVarName = "" Then
                    edgParamTypes.SelectedItem = par
                    SetFocusOnSelectedCell()
                    ' Focus goes to the grid cell first and then to the details control, so typing
                    ' continues in the details.
                    ctrlParamDetails.Focus()
                    Exit Sub
                End If
            Next
            Dim d As ParameterType = ParameterTypes.AddNew()
            edgParamTypes.SelectedItem = d
            SetFocusOnSelectedCell()
            ctrlParamDetails.Focus()
        End If
    End Sub

    Private Sub ctrlEditButtons_DeleteButtonClick(sender As Object, e As RoutedEventArgs) Handles ctrlEditButtons.DeleteButtonClick
        If Not ParameterTypes Is Nothing AndAlso Not edgParamTypes.SelectedItem Is Nothing Then
            Dim pt As ParameterType = edgParamTypes.SelectedItem
            ' The selected item is formatted into the message by its string form. The default
            ' result is No, so pressing Enter keeps the item.
            If MessageBox.Show(String.Format(RptSrvUIStrings.MsgQstnSureDeleteFilePermanently,
                                             pt),
                               UIHelper.GetWindowTitle(Me),
                               MessageBoxButton.YesNo,
                               MessageBoxImage.Question,
                               MessageBoxResult.No) = MessageBoxResult.Yes Then
                ParameterTypes.Remove(pt)
                ' The removal is saved straight away rather than waiting for the Save button, and
                ' the manager variables are then initialized again.
                ParameterTypes.Save(False)
                ParameterTypes.Manager.InitVariables(True)
            End If
        End If
    End Sub

    Private Sub ctrlEditButtons_CancelButtonClick(sender As Object, e As RoutedEventArgs) Handles ctrlEditButtons.CancelButtonClick
        ctrlExtraButtons.IsEnabled = True
    End Sub

    Private Sub RptParamTypesControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' This is checked only when the control loads. Later selection changes do not update it
        ' here.
        If edgParamTypes.SelectedItems.Count = 0 Then
            ctrlParamDetails.IsEnabled = False
        Else
            ctrlParamDetails.IsEnabled = True
        End If
    End Sub

    Private Sub edgParamTypes_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles edgParamTypes.SelectionChanged
        ' Only the no-selection state is passed to the edit buttons. Other selections leave their
        ' state unchanged.
        If edgParamTypes.SelectedItem Is Nothing Then
            ctrlEditButtons.ManageButtonsActivity(DataAction.NoSelection)
        End If
    End Sub

    Private Sub ctrlEditButtons_SaveButtonClick(sender As Object, e As RoutedEventArgs) Handles ctrlEditButtons.SaveButtonClick
        ParameterTypes.Manager.InitVariables(True)
        ctrlExtraButtons.IsEnabled = True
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
