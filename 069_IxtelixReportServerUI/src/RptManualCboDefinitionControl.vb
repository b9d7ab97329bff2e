' Edits the list entries (ParameterDetail records) of the Parameter in the DataContext through the
' dgParamDet grid. Add reuses the first entry whose DisplayName is empty or whitespace. Otherwise
' it creates a new entry linked to the parameter through ParamKey. Either way, the row is selected
' and its second column is put into edit mode. The remove button is enabled only while focus is
' inside the control, and remove deletes the selected entry.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.ReportServer.Api.Common
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls.Core
Imports System.ComponentModel

Class RptManualCboDefinitionControl

    Public Sub New()
        Call ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        Call InitializeComponent()
    End Sub

    Private ReadOnly Property Parameter As Parameter
        Get
            Return TryCast(DataContext, Parameter)
        End Get
    End Property

    ''' <summary>
    ''' GotFocus and LostFocus bubble up from child elements, so focus anywhere inside the control
    ''' enables the remove button.
    ''' </summary>
    Private Sub RptManualCboDefinitionControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        cmdRemove.IsEnabled = True
    End Sub

    Private Sub RptManualCboDefinitionControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        cmdRemove.IsEnabled = False
    End Sub

    Private Sub RptManualCboDefinitionControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
        cmdRemove.IsEnabled = False
    End Sub

    Private Sub SetFocusOnSelectedCell()
        ' Column index 1, the second column, is the cell that gets focus and edit mode.
        Dim dcCell As DataGridCell = dgParamDet.GetCell(dgParamDet.SelectedIndex, 1)

        If dcCell IsNot Nothing Then
            dcCell.Focus()
            dgParamDet.BeginEdit()
        End If
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As RoutedEventArgs) Handles cmdAdd.Click
        If Parameter Is Nothing Then Return

        ' Prevents a pile-up of blank entries: pressing Add twice without typing returns to the
        ' same empty row.
        For Each pDet As ParameterDetail In dgParamDet.Items
            If String.IsNullOrWhiteSpace(pDet.DisplayName) Then
                'Set focus on an existing empty param detail
                dgParamDet.SelectedItem = pDet
                SetFocusOnSelectedCell()
                Exit Sub
            End If
        Next

        ' ParamKey links the new entry to its owning parameter.
        Dim newPDet As ParameterDetail = Parameter.ParameterDetails.AddNew()
        'Normalize the new param detail record
        newPDet.ParamKey = Parameter.Key
        dgParamDet.SelectedItem = newPDet
        SetFocusOnSelectedCell()

    End Sub

    Private Sub cmdRemove_Click(sender As Object, e As RoutedEventArgs) Handles cmdRemove.Click
        If Parameter Is Nothing Then Return
        ' Does nothing when no Parameter is bound.
        Parameter.ParameterDetails.Remove(CType(Me.dgParamDet.SelectedItem, ParameterDetail))
    End Sub

End Class
