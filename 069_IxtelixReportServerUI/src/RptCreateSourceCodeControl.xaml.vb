Imports System.Windows
Imports Ixtelix.ReportServer.Api
Imports Microsoft.WindowsAPICodePack.Dialogs

''' <summary>
''' Writes the program's enum of report variables (RptVariables with VariableExtensions) from the
''' ParameterTypes in DataContext into a chosen folder.
''' </summary>
Friend Class RptCreateSourceCodeControl

    ''' <summary>
    ''' The theme is applied before InitializeComponent, so the style template is already set when
    ''' the XAML content is built.
    ''' </summary>
    Public Sub New()
        ThemeSelector.ApplyTheme(Me, ReportServerManager.StyleTemplateNr)
        InitializeComponent()
    End Sub

    Private Sub cmdCreateSourceCode_Click(sender As Object, e As RoutedEventArgs) Handles cmdCreateSourceCode.Click
        ' Nothing happens when DataContext is not a ParameterTypes, for example before a binding
        ' has set it.
        Dim parameterTypes = TryCast(DataContext, ParameterTypes)
        If parameterTypes Is Nothing Then Return
        ' The dialog picks a folder, not a file, and opens at the last folder used; Using disposes
        ' it when the handler ends.
        Using dialog As New CommonOpenFileDialog With {.Title = RptSrvUIStrings.WinTitleSelectLocationForExport, .IsFolderPicker = True, .InitialDirectory = ControlSettings.Default.LastSrcCodePath}
            ' Cancel writes nothing and leaves the stored path as it was.
            If dialog.ShowDialog(UIHelper.GetWindow(Me)) <> CommonFileDialogResult.Ok Then Return
            ' The folder is saved before generation starts, so it is remembered even if generation
            ' throws.
            ControlSettings.Default.LastSrcCodePath = dialog.FileName
            ControlSettings.Default.Save()
            ' With IsFolderPicker set, FileName holds the folder path; NameOf passes the literal
            ' text "RptVariables".
            SourceCodeGeneration.GenerateSourceCode(parameterTypes, NameOf(RptVariables), dialog.FileName)
        End Using
    End Sub

End Class
