' A WPF control that builds input rows for the parameters of the Report held in its DataContext,
' then either runs an external program or hands the entries to Report.DisplayReport for preview,
' print or export. A DataContext change fills paramControls, keyed by parameter name, and lays
' each entry out as a label and an input in its own grid row. The Show and Print buttons save the
' report, validate every entry and then read that same dictionary, either to fill command-line
' placeholders or to pass it on whole. Both run paths disable the control and show a wait cursor,
' and restore both in a Finally block.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports Microsoft.WindowsAPICodePack.Dialogs
Friend Class ReportParameterControl

#Region "Public Methods"

    ''' <summary>
    ''' The theme is applied before InitializeComponent, so it is in place before the elements
    ''' defined in XAML are created.
    ''' </summary>
    Public Sub New()
        ''
        ''Dieser Aufruf ist für Designer erforderlich.
        ''
        Ixtelix.Windows.Controls.ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        Me.InitializeComponent()
        ''
        ''Fügen Sie nach dem Aufruf InitializeComponent() Initialisierungen hinzu.
        ''
    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Set to True only when building the parameter rows throws in the DataContextChanged handler.
    ''' Nothing here resets it to False.
    ''' </summary>
    Friend Property HasInitError As Boolean = False
    ''' <summary>
    ''' Nothing when DataContext is empty or not a Report, which is why most handlers check it
    ''' first.
    ''' </summary>
    Private ReadOnly Property Report As Report
        Get
            Return TryCast(Me.DataContext, Report)
        End Get
    End Property
#End Region

#Region "Global Variables"
    ''' <summary>
    ''' Keyed by parameter name, as the lookup by ParName in ExecuteExternalCall shows. The
    ''' DataContextChanged handler replaces it wholesale.
    ''' </summary>
    Private paramControls As New Dictionary(Of String, ParamControls)
#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Runs Report.ExportOpenWith and waits for it to exit. Before that it checks that the program
    ''' file exists and that every parameter entry validates, and it substitutes parameter values
    ''' into Report.ExternalCMDLine. An exit code of 0 counts as success and any other code as an
    ''' error.
    ''' </summary>
    Private Sub ExecuteExternalCall()
        If Not Report Is Nothing Then
            If String.IsNullOrWhiteSpace(Report.ExportOpenWith) Then
                MessageBox.Show("The path to the external program is missing.", UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            If System.IO.File.Exists(Report.ExportOpenWith) = False Then
                MessageBox.Show(String.Format("The program couldn't be found in the path: {0}", Report.ExportOpenWith), UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Return
            End If
            ' Stops at the first entry whose Validate returns False, so the program is not
            ' started.
            For Each kvp In paramControls
                If kvp.Value.Validate = False Then Return
            Next
            ' It starts as Nothing so the Finally block can still assign it if an exception occurs
            ' before the cursor is captured.
            Dim oldCursor As Cursor = Nothing
            Try
                UIHelper.SetWaitCursor()
                Me.IsEnabled = False
                oldCursor = Me.Cursor
                Me.Cursor = Cursors.Wait
                Call System.Threading.Thread.Sleep(25)
                Dim cmdLine As String = ""
                ' With an empty ExternalCMDLine the program starts with empty arguments.
                If Not String.IsNullOrWhiteSpace(Report.ExternalCMDLine) Then
                    cmdLine = Report.ExternalCMDLine
                    'set the application variables @debug and @SingleDoc here, because it is only possible singles
                    Report.Manager.Variables.Update("@Debug", Report.Debuging)
                    Report.Manager.Variables.Update("@SingleDoc", False)
                    For Each par In Report.Parameters
                        ' Internal parameters take their value from Manager.Variables by
                        ' AppVarName, and all others from their input control. For example,
                        ' ExternalCMDLine "-id {CustNo}" with CustNo entered as 42 becomes "-id
                        ' 42". Placeholders that match no parameter name stay unchanged. A
                        ' non-internal parameter with no entry in paramControls raises an
                        ' exception, which the Catch below displays.
                        Dim value = If(par.ParameterType.ParType = ParameterTypes.internal, Report.Manager.Variables(par.ParameterType.AppVarName), paramControls(par.ParName).GetValue)
                        cmdLine = cmdLine.Replace("{" & par.ParName & "}", value.ToString)
                    Next
                End If

                Dim procInfo As ProcessStartInfo = New ProcessStartInfo() With {.FileName = Report.ExportOpenWith, .Arguments = cmdLine, .UseShellExecute = True, .WindowStyle = ProcessWindowStyle.Normal}
                ' WaitForExit blocks the UI thread until the external program ends, so the control
                ' stays disabled for that whole time.
                Using proc = Process.Start(procInfo)
                proc.WaitForExit()
                If proc.ExitCode = 0 Then
                    MessageBox.Show("The external process finsihed successfully.", UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Information)
                Else
                    MessageBox.Show("Thre was an error in the external process.", UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Error)
                End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & "StackTrace: " & ex.StackTrace, "Error - " & Report.DisplayName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Finally
                Me.IsEnabled = True
                Me.Cursor = oldCursor
                UIHelper.RemoveWaitCursor()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Checks that the report file exists and that every entry validates. With the custom option
    ''' selected, it also requires an existing export directory. It then maps the selected output
    ''' option to ExportTo and calls Report.DisplayReport with the entries and the directPrint flag.
    ''' </summary>
    Private Sub DisplayPrintExport(directPrint As Boolean)
        If Not Report Is Nothing Then
            If String.IsNullOrWhiteSpace(Report.ReportPath) Then
                MessageBox.Show(RptSrvUIStrings.MsgRepFilesPathIsEmpty, UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            If System.IO.File.Exists(Report.ReportPath) = False Then
                MessageBox.Show(String.Format(RptSrvUIStrings.MsgRepFilesPathNotExists, Report.ReportPath), UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            For Each kvp In paramControls
                If kvp.Value.Validate = False Then Return
            Next
            ' This check runs before the wait cursor is set, so focus can move to the path box
            ' while the control is still enabled.
            If optCustom.IsChecked Then
                If String.IsNullOrWhiteSpace(Report.ExportSettings.ExportPath) Then
                    MessageBox.Show(RptSrvUIStrings.MsgTxtLocationNotFound, UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Warning)
                    txtExportPath.Focus()
                    Return
                ElseIf System.IO.Directory.Exists(Report.ExportSettings.ExportPath) = False Then
                    MessageBox.Show(String.Format(RptSrvUIStrings.MsgTxtSpecifiedLocationNotFound, Report.ExportSettings.ExportPath), UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Warning)
                    txtExportPath.Focus()
                    Return
                End If
            End If
            Dim oldCursor As Cursor = Nothing
            Try
                UIHelper.SetWaitCursor()
                Me.IsEnabled = False
                oldCursor = Me.Cursor
                Me.Cursor = Cursors.Wait
                Call System.Threading.Thread.Sleep(25)
                ' The first checked option wins. If none of the listed options is checked (the
                ' preview case), the target stays ExportTo.None.
                Dim exportTarget = ExportTo.None
                If optPdf.IsChecked Then
                    exportTarget = ExportTo.PDF
                ElseIf optExcelData.IsChecked Then
                    exportTarget = ExportTo.ExcelData
                ElseIf optExcelFormatted.IsChecked Then
                    exportTarget = ExportTo.ExcelFormatted
                ElseIf optWord.IsChecked Then
                    exportTarget = ExportTo.Word
                ElseIf optCustom.IsChecked Then
                    ' The custom choice takes the report's stored ExportFormat, converted to
                    ' ExportTo, rather than a fixed format.
                    exportTarget = CType(Report.ExportFormat, ExportTo)
                End If
                Report.DisplayReport(paramControls, exportTarget, directPrint)
            Catch ex As Exception
                MessageBox.Show(ex.Message & vbCrLf & "StackTrace: " & ex.StackTrace, "Error - " & Report.DisplayName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Finally
                Me.IsEnabled = True
                Me.Cursor = oldCursor
                UIHelper.RemoveWaitCursor()
            End Try
        End If
    End Sub

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Rebuilds the parameter grid for the new Report and sets the output options to match it.
    ''' </summary>
    Private Sub ReportParameterControl_DataContextChanged(sender As Object, e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        If Object.Equals(e.OldValue, e.NewValue) Then
            Return
        End If
        ' The grid and the dictionary are cleared before the null check, so a missing report
        ' leaves an empty form.
        DynamicGrid.Children.Clear()
        DynamicGrid.RowDefinitions.Clear()
        paramControls.Clear()
        If Report Is Nothing Then
            Return
        End If
        Try
            ' The sort is set before GetParamControls is called, so the controls are built from
            ' the parameters ordered by ParSort.
            Report.Parameters.Sort = "ParSort"
            paramControls = Report.Parameters.GetParamControls(Me)
            ' Z is the row index. Each entry gets its own auto-height row, with the label in
            ' column 0 and the input in column 1, so the third entry lands in row 2.
            Dim Z As Integer = 0
            For Each par In paramControls
                Dim rowDef = New RowDefinition With {.Height = New GridLength(1, GridUnitType.Auto)}
                DynamicGrid.RowDefinitions.Add(rowDef)
                par.Value.LabelControl.SetValue(Grid.RowProperty, Z)
                par.Value.LabelControl.SetValue(Grid.ColumnProperty, 0)
                par.Value.InputControl.SetValue(Grid.RowProperty, Z)
                par.Value.InputControl.SetValue(Grid.ColumnProperty, 1)
                DynamicGrid.Children.Add(par.Value.LabelControl)
                DynamicGrid.Children.Add(par.Value.InputControl)
                Z += 1
            Next
            ' Reports that are not external calls preselect the custom export when export is
            ' allowed, and preview otherwise. External calls hide the output group, printer
            ' display and Print button, because Show sends them to ExecuteExternalCall.
            If Report.IsExternalCall = False Then
                If Report.ExportAllowed Then
                    optCustom.IsEnabled = True
                    optCustom.Visibility = System.Windows.Visibility.Visible
                    grdUserdefinied.Visibility = System.Windows.Visibility.Visible
                    optCustom.IsChecked = True
                Else
                    optCustom.IsEnabled = False
                    optCustom.Visibility = System.Windows.Visibility.Hidden
                    grdUserdefinied.Visibility = System.Windows.Visibility.Hidden
                    optPreview.IsChecked = True
                End If
            Else
                'here is no output format
                optCustom.IsChecked = False
                optPreview.IsChecked = False
                grpOutputFormat.Visibility = System.Windows.Visibility.Hidden
                txbPrinter.Visibility = System.Windows.Visibility.Hidden
                txbCurrentPrinter.Visibility = System.Windows.Visibility.Hidden
                cmdPrint.Visibility = System.Windows.Visibility.Hidden
            End If
        Catch ex As Exception
            ' On any failure the report's related error messages and the exception text are shown,
            ' HasInitError is set, and the hosting window is closed if one is found.
            MessageBox.Show("Fehler in der Berichtsdefinition, Bericht kann nicht geöffnet werden. Es ist folgender Fehler aufgetreten:" & vbCrLf & vbCrLf & Report.GetRelErrorMsgs.CreateErrorText & vbCrLf & vbCrLf & ex.Message, "Error - " & Report.DisplayName, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            HasInitError = True
            'close window
            If Not UIHelper.GetWindow(Me) Is Nothing Then UIHelper.GetWindow(Me).Close()
        End Try
    End Sub
    ''' <summary>
    ''' Saves the report settings first and ignores the result of Save, then prints directly.
    ''' </summary>
    Private Sub cmdPrint_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles cmdPrint.Click
        If Not Report Is Nothing Then
            Report.Save(False)
            DisplayPrintExport(True)
        End If
    End Sub
    ''' <summary>
    ''' Saves first, then starts the external program or runs preview/export, depending on
    ''' IsExternalCall.
    ''' </summary>
    Private Sub cmdShow_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles cmdShow.Click
        If Not Report Is Nothing Then
            Report.Save(False)
            If Report.IsExternalCall Then
                ExecuteExternalCall()
            Else
                DisplayPrintExport(False)
            End If
        End If
    End Sub
    Private Sub cmdCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles cmdCancel.Click
        UIHelper.GetWindow(Me).Close()
    End Sub

#Region "export options"
    ''' <summary>
    ''' The item source is assigned when the combo box loads, not in XAML.
    ''' </summary>
    Private Sub cboExportFormat_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboExportFormat.Loaded
        Me.cboExportFormat.ItemsSource = HardCodedLists.CrExportFormats
    End Sub
    Private Sub cboCodePage_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles cboCodePage.Loaded
        Me.cboCodePage.ItemsSource = HardCodedLists.CrCodePages
    End Sub
    ''' <summary>
    ''' Opens a folder picker. The starting folder is the report's export path if it exists, else
    ''' the last folder picked if it exists, else Documents. The chosen folder is stored both as the
    ''' user setting and in the report's ExportSettings.
    ''' </summary>
    Private Sub cmdSelectPath_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles cmdSelectPath.Click
        If Not Report Is Nothing Then
            Using dialog As New CommonOpenFileDialog With {
                .Title = RptSrvUIStrings.WinTitleSelectLocationForExport,
                .EnsureFileExists = False,
                .EnsurePathExists = True
            }
                dialog.IsFolderPicker = True
                If Not String.IsNullOrWhiteSpace(Report.ExportSettings.ExportPath) AndAlso System.IO.Directory.Exists(Report.ExportSettings.ExportPath) Then
                    dialog.InitialDirectory = Report.ExportSettings.ExportPath
                ElseIf Not String.IsNullOrWhiteSpace(ControlSettings.Default.LastSelectedExportPath) AndAlso System.IO.Directory.Exists(ControlSettings.Default.LastSelectedExportPath) Then
                    dialog.InitialDirectory = ControlSettings.Default.LastSelectedExportPath
                Else
                    dialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                End If
                If dialog.ShowDialog(UIHelper.GetWindow(Me)) = CommonFileDialogResult.Ok Then
                    ControlSettings.Default.LastSelectedExportPath = dialog.FileName
                    ControlSettings.Default.Save()
                    Report.ExportSettings.ExportPath = dialog.FileName
                End If
            End Using
        End If
    End Sub
    Private Sub SaveCustReportSettings(sender As Object, e As RoutedEventArgs)
        ' A confirmation appears only when Save returns True. Nothing is shown otherwise.
        If Report.Save(False) Then MessageBox.Show("Einstellungen wurden erfolgreich gespeichert.", UIHelper.GetWindowTitle(Me), MessageBoxButton.OK, MessageBoxImage.Information)
    End Sub
#End Region

#End Region

End Class
