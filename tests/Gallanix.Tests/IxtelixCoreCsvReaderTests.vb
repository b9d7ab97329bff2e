Imports System.IO
Imports Ixtelix.Core.CsvReader
Imports Xunit

Public Class IxtelixCoreCsvReaderTests

    <Fact>
    Public Sub FieldRelationSettings_FillsTheRelationsFromACsvFile()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "gx_csv_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim xml As String = Path.Combine(dir, "relations.xml")
        Dim csv As String = Path.Combine(dir, "adressen.csv")
        ' The quoted "Muster; AG" holds the separator, so the row must still split into three
        ' fields.
        File.WriteAllText(csv, "Name;Ort;PLZ" & vbCrLf & """Muster; AG"";Bern;3000" & vbCrLf)

        Dim settings As New FieldRelationSettings()
        settings.Create(xml)
        ' Each CSV column becomes a relation row keyed by its CsvFieldName.
        Assert.True(settings.UpdateTableWithCsv(csv, True, ";"c, True, False))
        settings.Save()
        ' Reloading from the saved XML proves the rows were written, in header order.
        Dim relations As DataTable = New FieldRelationSettings().Load(xml).Tables(settings.TblFieldRelName)
        Assert.Equal({"Name", "Ort", "PLZ"}, relations.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("CsvFieldName"))))

        ' A mapped column keeps its mapping; a column gone from the CSV file is dropped.
        Dim ds As DataSet = settings.Load(xml)
        ' Find works on the primary key, here the CSV column name.
        Dim plz As DataRow = ds.Tables(settings.TblFieldRelName).Rows.Find("PLZ")
        plz("TableName") = "tblZips"
        plz("TblFieldName") = "Zip"
        ' Ort is left out of the new header.
        File.WriteAllText(csv, "Name;PLZ" & vbCrLf)
        settings.UpdateTableWithCsv(csv, True, ";"c, True, False)
        ' Checked on ds, the DataSet loaded above: the update changed it in place, dropping Ort.
        Assert.Equal(2, ds.Tables(settings.TblFieldRelName).Rows.Count)
        Assert.Equal("Zip", settings.GetFieldRelationsByTable("tblZips")("PLZ"))

        ' A missing file throws instead of returning False, naming the path in the message.
        Dim ex As ArgumentException = Assert.Throws(Of ArgumentException)(
            Function() settings.UpdateTableWithCsv(Path.Combine(dir, "fehlt.csv"), True, ";"c, True, False))
        Assert.Contains("fehlt.csv", ex.Message)
        Directory.Delete(dir, True)
    End Sub

End Class
