Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Ixtelix.Data.Core
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Dal
Imports Ixtelix.ReportServer.UI
Imports ExportKind = Ixtelix.ReportServer.UI.ExportTo

Namespace Global.Ixtelix.ReportServer.Utility

    ''' <summary>
    ''' Opens Crystal Reports files with the logon of the report data database.
    ''' </summary>
    Public Module CrReportHelper

        Public Function OpenReport(reportPath As String, provider As ProviderName, connectionString As String) As ReportDocument
            Dim rep As New ReportDocument()
            rep.Load(reportPath)
            If Not String.IsNullOrWhiteSpace(connectionString) Then
                Dim conn As New DbConnectionStringHelper(provider, connectionString)
                rep.SetDatabaseLogon(conn.UserName, conn.Password, conn.DbServer, conn.Database)
            End If
            Return rep
        End Function

        ''' <summary>True when the report has a parameter field of the name.</summary>
        Public Function IsParameterExists(rep As ReportDocument, name As String, ignoreCase As Boolean) As Boolean
            Return rep.ParameterFields.Cast(Of ParameterField).Any(Function(field) String.Equals(field.Name, name, If(ignoreCase, StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)))
        End Function

        ''' <summary>The report's parameter field of the name (ignoring case); Nothing when there is none.</summary>
        Public Function GetParameterFieldByName(rep As ReportDocument, name As String) As ParameterField
            Return rep.ParameterFields.Cast(Of ParameterField).FirstOrDefault(Function(field) String.Equals(field.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>A report of the report server opened on the report data database.</summary>
        Friend Function OpenReport(report As Report) As ReportDocument
            Return OpenReport(report.ReportPath, ReportServerDataSet.GetInstance.RepDataProviderName, ReportServerDataSet.GetInstance.RepDataConnectionString)
        End Function

    End Module

    ''' <summary>
    ''' The label and the input control of one report parameter in the parameter dialog.
    ''' </summary>
    Public Class ParamControls

        Public Sub New(parameter As Parameter, inputControl As FrameworkElement)
            Me.Parameter = parameter
            Me.InputControl = inputControl
            Me.LabelControl = New Label With {.Content = parameter.DisplayName, .Target = inputControl}
        End Sub

        Public ReadOnly Property Parameter As Parameter
        Public ReadOnly Property LabelControl As Label
        Public ReadOnly Property InputControl As FrameworkElement

        ''' <summary>The entered value as the control holds it; Nothing when nothing is entered.</summary>
        Private ReadOnly Property RawValue As Object
            Get
                Select Case True
                    Case TypeOf InputControl Is ComboBox : Return DirectCast(InputControl, ComboBox).SelectedValue
                    Case TypeOf InputControl Is DatePicker : Return DirectCast(InputControl, DatePicker).SelectedDate
                    Case TypeOf InputControl Is CheckBox : Return DirectCast(InputControl, CheckBox).IsChecked.GetValueOrDefault()
                    Case Else
                        Dim text As String = DirectCast(InputControl, TextBox).Text
                        Return If(String.IsNullOrEmpty(text), Nothing, text)
                End Select
            End Get
        End Property

        ''' <summary>The value in the parameter's Crystal type, as entered when it does not convert.</summary>
        Public Function GetValue() As Object
            Dim value As Object = Nothing
            If Not ParameterExtensions.TryParseToParamType(Parameter.ParCrType, RawValue, value) Then value = RawValue
            Return value
        End Function

        ''' <summary>False, with a message, while the parameter has no value.</summary>
        Public Function Validate() As Boolean
            If RawValue IsNot Nothing Then Return True
            MessageBox.Show(RptSrvApiStrings.ErrorMustEnterValue, Parameter.DisplayName, MessageBoxButton.OK, MessageBoxImage.Warning)
            InputControl.Focus()
            Return False
        End Function

        ''' <summary>Puts a value into the control (a default or a variable's value).</summary>
        Friend Sub SetValue(value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return
            Select Case True
                Case TypeOf InputControl Is ComboBox : DirectCast(InputControl, ComboBox).SelectedValue = value
                Case TypeOf InputControl Is DatePicker
                    Dim dateValue As Date
                    If Date.TryParse(value.ToString(), dateValue) Then DirectCast(InputControl, DatePicker).SelectedDate = dateValue
                Case TypeOf InputControl Is CheckBox
                    Dim boolValue As Boolean = False
                    If ParameterExtensions.TryParseToParamType(ParCrType.Boolean, value, boolValue) Then DirectCast(InputControl, CheckBox).IsChecked = boolValue
                Case Else : DirectCast(InputControl, TextBox).Text = value.ToString()
            End Select
        End Sub

    End Class

    ''' <summary>
    ''' The report server's Crystal Reports jobs: the parameter dialog's input controls, showing,
    ''' printing and exporting a report with the entered values, and reading a report file's
    ''' parameters, texts and tables into its definition.
    ''' </summary>
    Public Module ReportExtensions

        ''' <summary>
        ''' One input control for each parameter that is not filled from a variable, keyed by the
        ''' Crystal parameter name, with the default value of its type (a variable's value when
        ''' the default names one).
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Function GetParamControls(parameters As Parameters, owner As FrameworkElement) As Dictionary(Of String, ParamControls)
            Dim result As New Dictionary(Of String, ParamControls)
            Dim variables As Variables = parameters.Manager.Variables
            variables.RefreshVariables()
            For Each par In parameters
                If par.ParameterType Is Nothing OrElse par.ParameterType.ParType = ParType.Variable Then Continue For
                Dim input As FrameworkElement
                Select Case par.ParameterType.ParType
                    Case ParType.ManualComboBox, ParType.ChkManualComboBox
                        input = New ComboBox With {.ItemsSource = par.ParameterDetails, .DisplayMemberPath = "DisplayName", .SelectedValuePath = "Value"}
                    Case ParType.TableComboBox, ParType.ChkTableComboBox
                        input = New ComboBox With {.ItemsSource = par.GetItemsSource()?.DefaultView, .DisplayMemberPath = ParameterExtensions.cDISPLAYMEMBERPATH, .SelectedValuePath = ParameterExtensions.cSELECTEDVALUEPATH}
                    Case ParType.Datepicker, ParType.ChkDatepicker
                        input = New DatePicker()
                    Case ParType.Checkbox
                        input = New CheckBox()
                    Case Else
                        input = New TextBox()
                End Select
                input.Margin = New Thickness(2)
                Dim controls As New ParamControls(par, input)
                Dim defaultValue As String = par.ParameterType.DefaultValue
                controls.SetValue(If(ParameterExtensions.IsVariable(defaultValue) AndAlso variables.ContainsKey(defaultValue), variables(defaultValue), defaultValue))
                result.Add(par.ParName, controls)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Fills the report with the entered values, the variables and its texts, then prints it
        ''' on the manager's printer, shows it (ExportKind.None) or exports it.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub DisplayReport(report As Report, paramControls As Dictionary(Of String, ParamControls), exportTarget As ExportKind, directPrint As Boolean)
            Dim rep As ReportDocument = CreateReportDocument(report, Function(par) If(paramControls.ContainsKey(par.ParName), paramControls(par.ParName).GetValue(), Nothing))

            If directPrint Then
                Dim settings As PrinterSettings = report.Manager.PrinterSettings
                rep.PrintOptions.PrinterName = settings.PrinterName
                rep.PrintToPrinter(settings, New PageSettings(settings), False)
                rep.Close()
            ElseIf exportTarget = ExportKind.None Then
                Dim previewWindow As New ReportDisplayWindow With {.DataContext = report}
                previewWindow.Show()
                previewWindow.ReportDisplayControl.ReportSource = rep
            Else
                Dim fileName As String = Nothing
                Dim settings As IExportSettings = report.ExportSettings
                If exportTarget = CType(report.ExportFormat, ExportKind) AndAlso Not String.IsNullOrWhiteSpace(settings.ExportPath) Then
                    Dim name As String = If(String.IsNullOrWhiteSpace(settings.ExportFileName), report.DisplayName, settings.ExportFileName)
                    If settings.ExportAddDatePrefix Then name = Date.Now.ToString(If(String.IsNullOrWhiteSpace(settings.ExportPrefixDateFormat), "yyyy-MM-dd_", settings.ExportPrefixDateFormat)) & name
                    fileName = Path.Combine(settings.ExportPath, name & FileExtension(exportTarget))
                End If
                rep.ExportTo(report, exportTarget, RptSrvUIStrings.TitleSelectSaveAsPath, FileExtension(exportTarget), exportTarget.ToString() & "|*" & FileExtension(exportTarget), fileName)
                rep.Close()
            End If
        End Sub

        ''' <summary>
        ''' Opens the report and hands it the values of its parameters: a variable's value, else what
        ''' getValue gives (the entered value), and its texts in the display language.
        ''' </summary>
        Friend Function CreateReportDocument(report As Report, getValue As Func(Of Parameter, Object)) As ReportDocument
            Dim variables As Variables = report.Manager.Variables
            variables.RefreshVariables()
            variables.Update("@Debug", report.Debuging)
            variables.Update("@SingleDoc", False)
            Dim rep As ReportDocument = CrReportHelper.OpenReport(report)
            For Each par In report.Parameters
                If par.ParameterType IsNot Nothing AndAlso par.ParameterType.ParType = ParType.Variable Then
                    rep.SetParameterValue(par.ParName, variables(par.ParameterType.AppVarName))
                Else
                    Dim value As Object = getValue(par)
                    If value IsNot Nothing Then rep.SetParameterValue(par.ParName, value)
                End If
            Next
            For Each txt In report.TextVars
                rep.SetParameterValue(txt.TextVarName, txt.DisplayText)
            Next
            Return rep
        End Function

        ''' <summary>
        ''' Writes the report in the format of the target to fileName, or to the file the user
        ''' chooses when fileName is empty, and opens it when the report's export settings ask for it.
        ''' </summary>
        <Runtime.CompilerServices.Extension>
        Public Sub ExportTo(rep As ReportDocument, report As Report, exportTarget As ExportKind, title As String, defaultExt As String, filter As String, fileName As String)
            If String.IsNullOrWhiteSpace(fileName) Then fileName = AskFileName(report, title, defaultExt, filter)
            If fileName Is Nothing Then Return
            Dim settings As IExportSettings = report.ExportSettings
            With rep.ExportOptions
                .ExportDestinationType = ExportDestinationType.DiskFile
                .ExportFormatType = FormatType(exportTarget)
                .ExportDestinationOptions = New DiskFileDestinationOptions With {.DiskFileName = fileName}
                .ExportFormatOptions = FormatOptions(exportTarget, TryCast(settings, CustReportSetting))
                rep.Export()
            End With
            If settings IsNot Nothing AndAlso settings.ExportAutoOpen Then
                If String.IsNullOrWhiteSpace(settings.ExportOpenWith) Then
                    Process.Start(fileName)?.Dispose()
                Else
                    Process.Start(settings.ExportOpenWith, """" & fileName & """")?.Dispose()
                End If
            End If
        End Sub

        ''' <summary>The file the user chooses in the save dialog; Nothing when cancelled (a method of its
        ''' own, so that an export to a given file needs no WPF).</summary>
        Private Function AskFileName(report As Report, title As String, defaultExt As String, filter As String) As String
            Dim dialog As New Microsoft.Win32.SaveFileDialog With {.Title = title, .DefaultExt = defaultExt, .Filter = filter, .FileName = report.DisplayName & defaultExt}
            Return If(dialog.ShowDialog().GetValueOrDefault(), dialog.FileName, Nothing)
        End Function

        Private Function FormatType(exportTarget As ExportKind) As ExportFormatType
            Select Case exportTarget
                Case ExportKind.ExcelData : Return ExportFormatType.ExcelRecord
                Case ExportKind.ExcelFormatted : Return ExportFormatType.Excel
                Case ExportKind.Word : Return ExportFormatType.WordForWindows
                Case ExportKind.CSV : Return ExportFormatType.CharacterSeparatedValues
                Case ExportKind.Text : Return ExportFormatType.Text
                Case Else : Return ExportFormatType.PortableDocFormat
            End Select
        End Function

        ''' <summary>A CSV export gets the code page and the unquote choice of the user's export settings.</summary>
        Private Function FormatOptions(exportTarget As ExportKind, settings As CustReportSetting) As Object
            If exportTarget <> ExportKind.CSV OrElse settings Is Nothing Then Return Nothing
            Return New CharacterSeparatedValuesFormatOptions With {.Delimiter = If(settings.Unquote, "", """"), .CodePage = settings.CodePage}
        End Function

        Private Function FileExtension(exportTarget As ExportKind) As String
            Select Case exportTarget
                Case ExportKind.ExcelData, ExportKind.ExcelFormatted : Return ".xls"
                Case ExportKind.Word : Return ".doc"
                Case ExportKind.CSV : Return ".csv"
                Case ExportKind.Text : Return ".txt"
                Case Else : Return ".pdf"
            End Select
        End Function

        ''' <summary>Adds the report file's parameters (named fl_p_…) that the definition lacks.</summary>
        <Runtime.CompilerServices.Extension>
        Public Sub UpdateParameters(report As Report)
            Using rep As ReportDocument = CrReportHelper.OpenReport(report)
                For Each field As ParameterField In rep.ParameterFields
                    If Not field.Name.StartsWith("fl_p_", StringComparison.OrdinalIgnoreCase) OrElse report.Parameters.Any(Function(itm) String.Equals(itm.ParName, field.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
                    Dim par As Parameter = report.Parameters.AddNew()
                    par.ParName = field.Name
                    par.ParCrType = field.ParameterValueType
                    par.ParSort = report.Parameters.Count
                Next
            End Using
        End Sub

        ''' <summary>Adds the report file's other parameters, its texts, that the definition lacks.</summary>
        <Runtime.CompilerServices.Extension>
        Public Sub UpdateTextVars(report As Report)
            Using rep As ReportDocument = CrReportHelper.OpenReport(report)
                For Each field As ParameterField In rep.ParameterFields
                    If field.Name.StartsWith("fl_p_", StringComparison.OrdinalIgnoreCase) OrElse report.TextVars.Any(Function(txt) String.Equals(txt.TextVarName, field.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
                    report.TextVars.AddNew().TextVarName = field.Name
                Next
            End Using
        End Sub

        ''' <summary>Adds the tables the report file reads that the definition lacks.</summary>
        <Runtime.CompilerServices.Extension>
        Public Sub UpdateTables(report As Report)
            Using rep As ReportDocument = CrReportHelper.OpenReport(report)
                For Each tbl As CrystalDecisions.CrystalReports.Engine.Table In rep.Database.Tables
                    If report.Tables.Any(Function(itm) String.Equals(itm.TableName, tbl.Name, StringComparison.OrdinalIgnoreCase)) Then Continue For
                    report.Tables.AddNew().TableName = tbl.Name
                Next
            End Using
        End Sub

    End Module

End Namespace
