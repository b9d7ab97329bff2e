' A WPF control for editing up to five display-text slots of the ParameterDetail set as its
' DataContext, each slot a prefix, a display field and a suffix. When the DataContext changes, the
' columns of the detail's table fill all five field combo boxes. Each slot's delete button asks
' for confirmation first. On Yes, it clears that slot's three values and the text of its combo
' box.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Ixtelix.ReportServer.Api

Friend Class FixTextDGControl
    Public Sub New()
        ' The theme is applied before InitializeComponent, so it acts on the control before its
        ' XAML content is loaded.
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    Private ReadOnly Property ParamDetail As ParameterDetail
        Get
            ' TryCast yields Nothing when the DataContext is empty or of another type, so callers
            ' must handle Nothing.
            Return TryCast(DataContext, ParameterDetail)
        End Get
    End Property

    ''' <summary>The display fields are chosen from the columns of the detail's table.</summary>
    Private Sub FixTextDGControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' With no usable detail, the combo boxes keep whatever item lists they had before.
        If ParamDetail Is Nothing Then Return
        ' One column list is fetched once and shared by all five combo boxes.
        Dim columns = ParamDetail.Manager.GetDBColumns(ParamDetail.DetTable)
        For Each cbo In {cboDisp1, cboDisp2, cboDisp3, cboDisp4, cboDisp5}
            cbo.ItemsSource = columns
        Next
    End Sub

    Private Function DeleteEntries() As Boolean
        ' Only an explicit Yes counts as consent; No leaves the slot untouched.
        If MessageBox.Show(RptSrvUIStrings.MsgQstnReallyDeleteValuesFormLine, RptSrvUIStrings.MsgTitleDisplayText, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            Return True
        End If
        Return False
    End Function

    Private Sub cmdDelDisp1_Click(sender As Object, e As RoutedEventArgs) Handles cmdDelDisp1.Click
        If DeleteEntries() Then
            ' Prefix, field and suffix of slot 1 are always cleared together, never one alone.
            With ParamDetail
                .Prefix1 = ""
                .Dispfield1 = ""
                .Suffix1 = ""
            End With
            ' The combo's Text is reset too, so the box shows the slot as empty.
            cboDisp1.Text = ""
        End If
    End Sub

    Private Sub cmdDelDisp2_Click(sender As Object, e As RoutedEventArgs) Handles cmdDelDisp2.Click
        ' Same confirm-then-clear sequence as slot 1, applied to slot 2.
        If DeleteEntries() Then
            With ParamDetail
                .Prefix2 = ""
                .Dispfield2 = ""
                .Suffix2 = ""
            End With
            cboDisp2.Text = ""
        End If
    End Sub

    Private Sub cmdDelDisp3_Click(sender As Object, e As RoutedEventArgs) Handles cmdDelDisp3.Click
        ' Same confirm-then-clear sequence, applied to slot 3.
        If DeleteEntries() Then
            With ParamDetail
                .Prefix3 = ""
                .Dispfield3 = ""
                .Suffix3 = ""
            End With
            cboDisp3.Text = ""
        End If
    End Sub

    Private Sub cmdDelDisp4_Click(sender As Object, e As RoutedEventArgs) Handles cmdDelDisp4.Click
        ' Same confirm-then-clear sequence, applied to slot 4.
        If DeleteEntries() Then
            With ParamDetail
                .Prefix4 = ""
                .Dispfield4 = ""
                .Suffix4 = ""
            End With
            cboDisp4.Text = ""
        End If
    End Sub

    Private Sub cmdDelDisp5_Click(sender As Object, e As RoutedEventArgs) Handles cmdDelDisp5.Click
        ' Same confirm-then-clear sequence, applied to slot 5.
        If DeleteEntries() Then
            With ParamDetail
                .Prefix5 = ""
                .Dispfield5 = ""
                .Suffix5 = ""
            End With
            cboDisp5.Text = ""
        End If
    End Sub

End Class
