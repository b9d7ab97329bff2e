Imports System.IO
Imports System.Text
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.ReportServer.Utility
Imports Xunit

''' <summary>
''' Tests that a saved, reloaded report passes parameter values, variables and language texts into
''' the report document and its CSV export.
''' </summary>
Public Class IxtelixReportServerUITests

    ''' <summary>
    ''' The values that the parameter dialog hands over (entered values, variables, texts) reach the
    ''' report, as the Crystal Reports stand-in records them.
    ''' </summary>
    <Fact>
    Public Sub SavedReport_GetsTheEnteredValuesTheVariablesAndItsTexts()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Rechnung", ParType.Textbox)
        Dim pt As ParameterType = manager.ParameterTypes.AddNew()
        pt.ParType = ParType.Variable
        pt.ParNameD = "Benutzer"
        pt.AppVarName = "@ActUser"
        Assert.True(manager.ParameterTypes.Save(False))
        Dim userPar As Parameter = rep.Parameters.AddNew()
        userPar.ParName = "fl_p_user"
        userPar.ParameterType = pt
        Dim title As TextVar = rep.TextVars.AddNew()
        title.TextVarName = "txt_title"
        title.TextD = "Rechnung"
        title.TextE = "Invoice"
        Assert.True(rep.Save())
        manager.ReloadAllData()
        ' English is chosen after the reload and before the document is built, so TextE is
        ' expected rather than TextD.
        manager.DisplayLanguage = "E"c
        ' The variable is set after ReloadAllData, so the value is in place when the document is
        ' built.
        manager.Variables.Update(RptVariables.ActUser, "max")

        Dim loaded = manager.Reports.FindbyPath(rep.ReportPath)
        ' The callback answers "42" for every parameter it is asked about. Only the Textbox
        ' parameter is expected to show it; the variable parameter shows the variable's value.
        Using doc = ReportExtensions.CreateReportDocument(loaded, Function(par) "42")
            Dim recorded As String = doc.ToString()

            Assert.Contains("fl_p_Rechnung = 42", recorded)
            Assert.Contains("fl_p_user = max", recorded)
            Assert.Contains("txt_title = Invoice", recorded)
        End Using
    End Sub

    ''' <summary>
    ''' A CSV export is written in the code page and without the quotes that the user's stored
    ''' export settings ask for.
    ''' </summary>
    <Fact>
    Public Sub CsvExport_UsesTheStoredCodePageAndUnquote()
        Dim manager = RepSrvTestDb.NewManager()
        Dim rep = RepSrvTestDb.NewReport(manager, "Liste", ParType.Textbox)
        ' DirectCast throws InvalidCastException unless ExportSettings is a CustReportSetting.
        Dim settings = DirectCast(rep.ExportSettings, CustReportSetting)
        settings.CodePage = 1252
        settings.Unquote = True
        Assert.True(rep.Save())
        manager.ReloadAllData()
        Dim loaded = manager.Reports.FindbyPath(rep.ReportPath)
        Dim file As String = Path.Combine(manager.ReportPath, "Liste.csv")

        Using doc = ReportExtensions.CreateReportDocument(loaded, Function(par) "Müller")
            doc.ExportTo(loaded, Ixtelix.ReportServer.UI.ExportTo.CSV, "", ".csv", "", file)
        End Using

        ' The file is read back with the same code page, so the "ü" matches only if it was written
        ' in it. The unquoted line shows Unquote was applied.
        Assert.Contains("fl_p_Liste = Müller", IO.File.ReadAllLines(file, Encoding.GetEncoding(1252)))
    End Sub

End Class
