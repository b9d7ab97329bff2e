' Code-behind for a WPF control that edits a document type's report files and printer settings,
' reading its DocTypeViewModel from the DataContext. OpenReport lets the user pick a .rpt file
' under the report server's report path, copies files from other folders into its "User"
' subfolder, and writes only the file name into the given text box. The focus handlers switch
' which printer-settings grid, "all pages equal" checkbox and report-name border is visible, so
' only one of the Ori, Copy1, Copy2 and PaySlip groups shows at a time. A text-changed handler
' keeps the notes length counter current.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Api
Imports Api.Invoice
Imports Api.Common
Imports Api.Financial
Imports Api.Base
Imports Api.Event
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.ReportServer
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class DocTypeDetailsControl
    Public Sub New()

        ' Dieser Aufruf ist zur Designerunterstützung erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    Public Property printDoc As New PrintDocument
    ''' <summary>
    ''' Returns Nothing whenever the DataContext is not a DocTypeViewModel, so callers must check
    ''' for Nothing before use, as OpenReport does.
    ''' </summary>
    Public ReadOnly Property DocTypeViewModel As DocTypeViewModel
        Get
            Return TryCast(DataContext, DocTypeViewModel)
        End Get
    End Property

    Private Sub DocTypeDetailsControl_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized


        ' With no installed printer the XAML's initial visibility is kept; otherwise the Ori group
        ' is shown, the same state txtReportOri_GotFocus sets.
        If PrinterSettings.InstalledPrinters.Count >= 1 Then
            gdPrinterSettingOri.Visibility = Visibility.Visible
            gdPrinterSettingCopy1.Visibility = Visibility.Hidden
            gdPrinterSettingCopy2.Visibility = Visibility.Hidden
            gdPrinterSettingPaySlip.Visibility = Visibility.Hidden
            chkAllPageEqual.Visibility = Visibility.Visible
            chkAllPageEqualCopy1.Visibility = Visibility.Hidden
            chkAllPageEqualCopy2.Visibility = Visibility.Hidden
            brdRptNameOrig.Visibility = Visibility.Visible
            brdRptNameCopy1.Visibility = Visibility.Hidden
            brdRptNameCopy2.Visibility = Visibility.Hidden
            brdRptNameEZ.Visibility = Visibility.Hidden
        End If

    End Sub

    ''' <summary>
    ''' Fills textBox with a report file name chosen by the user; does nothing when there is no view
    ''' model or no current document type.
    ''' </summary>
    Private Sub OpenReport(textBox As TextBox)

        If DocTypeViewModel IsNot Nothing AndAlso DocTypeViewModel.CurrentDocType IsNot Nothing Then
            Dim openFileDialog As New Microsoft.Win32.OpenFileDialog
            ' The report root comes from the current document type's manager, so the current
            ' document type must be a DataRowObject(Of InvoiceManager).
            Dim pathFolder As String = CType(DocTypeViewModel.CurrentDocType, DataRowObject(Of InvoiceManager)).Manager.Application.ReportServer.ReportPath

            openFileDialog.Filter = "Report Files|*.rpt"

            Try
                ' If the report root is missing, the dialog never opens and only a message is
                ' shown.
                If System.IO.Directory.Exists(pathFolder) Then
                    openFileDialog.InitialDirectory = pathFolder

                    ' ShowDialog returns a nullable Boolean, so cancelling or closing the dialog
                    ' skips the whole block.
                    If openFileDialog.ShowDialog = True Then
                        Dim strFileName As String = System.IO.Path.GetFileName(openFileDialog.FileName)
                        Dim pathSourceFolder As String = System.IO.Path.GetDirectoryName(openFileDialog.FileName)
                        Dim pathDestFolder As String = System.IO.Path.Combine(pathFolder, "User")
                        Dim pathDest As String

                        ' Files already in the root or in its User folder are used in place.
                        ' Picking ReportPath\User\A.rpt copies nothing and sets the text to
                        ' "A.rpt". Equals compares ordinally, so a path that differs only in
                        ' letter case counts as another folder and is copied.
                        If Not pathSourceFolder.Equals(pathFolder) AndAlso Not pathSourceFolder.Equals(pathDestFolder) Then
                            If Not System.IO.Directory.Exists(pathDestFolder) Then System.IO.Directory.CreateDirectory(pathDestFolder)

                            pathDest = System.IO.Path.Combine(pathDestFolder, strFileName)

                            ' Answering No leaves the text box unchanged; Yes overwrites the
                            ' existing copy.
                            If System.IO.File.Exists(pathDest) Then
                                Select Case MessageBox.Show(InvoiceStrings.MsgQuestionReportExistsDoYouWantToRewriteFile, Common.GlobalStrings.MsgTitleInformation, MessageBoxButton.YesNo, MessageBoxImage.Information)
                                    Case MessageBoxResult.No
                                        Exit Sub

                                    Case MessageBoxResult.Yes
                                        System.IO.File.Copy(openFileDialog.FileName, pathDest, True)

                                End Select

                            Else
                                ' No overwrite flag is needed here, because the target was just
                                ' checked to be absent.
                                System.IO.File.Copy(openFileDialog.FileName, pathDest)

                            End If
                        End If

                        UIHelper.SetWaitCursor()
                        ' Only the file name is stored, not its folder, so the same name in root
                        ' and User folder cannot be told apart here.
                        textBox.Text = strFileName
                        UIHelper.RemoveWaitCursor()

                    End If

                Else
                    MessageBox.Show("Der Standard Pfad von Reportfiles existiert nicht.", "Information", MessageBoxButton.OK, MessageBoxImage.Information)
                End If

            Catch ex As Exception
                ' Any I/O failure, such as access denied while copying, is shown as its message,
                ' and the text box keeps its old value.
                MessageBox.Show(ex.Message)
            End Try

        End If

    End Sub

    Private Sub OpenReportCopy1(sender As Object, e As RoutedEventArgs) Handles cmdReportCopy1.Click
        OpenReport(txtReportCopy1)
    End Sub

    Private Sub OpenReportCopy2(sender As Object, e As RoutedEventArgs) Handles cmdReportCopy2.Click
        OpenReport(txtReportCopy2)
    End Sub

    ''' <summary>
    ''' The pay slip button fills txtReportPaySlip, whose settings group uses the EZ border.
    ''' </summary>
    Private Sub OpenReportEZ(sender As Object, e As RoutedEventArgs) Handles cmdReportPaySlip.Click
        OpenReport(txtReportPaySlip)
    End Sub

    ''' <summary>
    ''' Shows the Ori group when the Crystal report field or its checkbox gets focus.
    ''' </summary>
    Private Sub txtReportOri_GotFocus(sender As Object, e As RoutedEventArgs) Handles iscCrystalReportOri.GotFocus, chkAllPageEqual.GotFocus

        gdPrinterSettingOri.Visibility = Visibility.Visible
        gdPrinterSettingCopy1.Visibility = Visibility.Hidden
        gdPrinterSettingCopy2.Visibility = Visibility.Hidden
        gdPrinterSettingPaySlip.Visibility = Visibility.Hidden
        chkAllPageEqual.Visibility = Visibility.Visible
        chkAllPageEqualCopy1.Visibility = Visibility.Hidden
        chkAllPageEqualCopy2.Visibility = Visibility.Hidden
        brdRptNameOrig.Visibility = Visibility.Visible
        brdRptNameCopy1.Visibility = Visibility.Hidden
        brdRptNameCopy2.Visibility = Visibility.Hidden
        brdRptNameEZ.Visibility = Visibility.Hidden

    End Sub

    ''' <summary>
    ''' Shows only the Copy1 group when any of its text box, button or checkbox gets focus.
    ''' </summary>
    Private Sub txtReportCopy1_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtReportCopy1.GotFocus, cmdReportCopy1.GotFocus, chkAllPageEqualCopy1.GotFocus

        gdPrinterSettingOri.Visibility = Visibility.Hidden
        gdPrinterSettingCopy1.Visibility = Visibility.Visible
        gdPrinterSettingCopy2.Visibility = Visibility.Hidden
        gdPrinterSettingPaySlip.Visibility = Visibility.Hidden
        chkAllPageEqual.Visibility = Visibility.Hidden
        chkAllPageEqualCopy1.Visibility = Visibility.Visible
        chkAllPageEqualCopy2.Visibility = Visibility.Hidden
        brdRptNameOrig.Visibility = Visibility.Hidden
        brdRptNameCopy1.Visibility = Visibility.Visible
        brdRptNameCopy2.Visibility = Visibility.Hidden
        brdRptNameEZ.Visibility = Visibility.Hidden

    End Sub

    ''' <summary>
    ''' Shows only the Copy2 group, the same way as for Copy1.
    ''' </summary>
    Private Sub txtReportCopy2_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtReportCopy2.GotFocus, cmdReportCopy2.GotFocus, chkAllPageEqualCopy2.GotFocus

        gdPrinterSettingOri.Visibility = Visibility.Hidden
        gdPrinterSettingCopy1.Visibility = Visibility.Hidden
        gdPrinterSettingCopy2.Visibility = Visibility.Visible
        gdPrinterSettingPaySlip.Visibility = Visibility.Hidden
        chkAllPageEqual.Visibility = Visibility.Hidden
        chkAllPageEqualCopy1.Visibility = Visibility.Hidden
        chkAllPageEqualCopy2.Visibility = Visibility.Visible
        brdRptNameOrig.Visibility = Visibility.Hidden
        brdRptNameCopy1.Visibility = Visibility.Hidden
        brdRptNameCopy2.Visibility = Visibility.Visible
        brdRptNameEZ.Visibility = Visibility.Hidden

    End Sub

    ''' <summary>
    ''' Shows the PaySlip grid and the EZ border; this group has no "all pages equal" checkbox, so
    ''' all three are hidden.
    ''' </summary>
    Private Sub txtReportPaySlip_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtReportPaySlip.GotFocus, cmdReportPaySlip.GotFocus

        gdPrinterSettingOri.Visibility = Visibility.Hidden
        gdPrinterSettingCopy1.Visibility = Visibility.Hidden
        gdPrinterSettingCopy2.Visibility = Visibility.Hidden
        gdPrinterSettingPaySlip.Visibility = Visibility.Visible
        chkAllPageEqual.Visibility = Visibility.Hidden
        chkAllPageEqualCopy1.Visibility = Visibility.Hidden
        chkAllPageEqualCopy2.Visibility = Visibility.Hidden
        brdRptNameOrig.Visibility = Visibility.Hidden
        brdRptNameCopy1.Visibility = Visibility.Hidden
        brdRptNameCopy2.Visibility = Visibility.Hidden
        brdRptNameEZ.Visibility = Visibility.Visible

    End Sub

    ''' <summary>
    ''' Has no Handles clause and always reads txtNotes, whatever the sender. For 12 characters and
    ''' a MaxLength of 500 it shows "(12/500)".
    ''' </summary>
    Private Sub TextBox_TextChanged(sender As Object, e As TextChangedEventArgs)
        LbMaxLengthNotes.Content = String.Format("({0}/{1})", txtNotes.Text.Length, txtNotes.MaxLength)
    End Sub

End Class
