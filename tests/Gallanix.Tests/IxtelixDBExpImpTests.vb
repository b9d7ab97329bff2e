Imports System.Data.Odbc
Imports System.Diagnostics
Imports System.IO
Imports Xunit

Public Class IxtelixDBExpImpTests

    ''' <summary>
    ''' Runs the program under Mono with a user DSN (ODBCINI) built from the test connection string.
    ''' </summary>
    Private Shared Function Run(ParamArray switches As String()) As Integer
        ' The builder splits the shared connection string so that its driver, server, port,
        ' database, user and password can be handed to the program separately.
        Dim builder As New OdbcConnectionStringBuilder(IxtelixDBExpImpApiTests.ConnStr)
        Dim odbcIni = Path.Combine(Path.GetTempPath(), "dump_odbc.ini")
        ' Writes a one-DSN ini file named gallanix_dump_dsn; the braces that the connection-string
        ' form puts around the driver name are trimmed off.
        File.WriteAllLines(odbcIni, {"[gallanix_dump_dsn]", $"Driver={builder.Driver.Trim("{"c, "}"c)}", $"Server={builder("Server")}", $"Port={builder("Port")}", $"Database={builder("Database")}"})

        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Ixtelix.DBExpImp.exe")
        ' The program gets the DSN, the database type, the login and the password as switches; the
        ' caller's switches follow, joined by spaces.
        Dim start As New ProcessStartInfo("mono", $"""{exe}"" -odbc:gallanix_dump_dsn -dbtype:Odbc -login:{builder("Uid")} -pw:{builder("Pwd")} {String.Join(" ", switches)}") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        ' ODBCINI points the child process's ODBC driver manager at the ini file just written.
        start.EnvironmentVariables("ODBCINI") = odbcIni
        Using process = Diagnostics.Process.Start(start)
            ' Both streams are read to their end before waiting; the combined text becomes the
            ' assertion message when the exit code is not 0.
            Dim output = process.StandardOutput.ReadToEnd() & process.StandardError.ReadToEnd()
            process.WaitForExit()
            Assert.True(process.ExitCode = 0, output)
            Return process.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub ProgramExportsAndImportsFromItsCommandLine()
        IxtelixDBExpImpApiTests.CreateItemsTable()
        Dim expected = IxtelixDBExpImpApiTests.ReadRows("dump_items")
        Dim dump = Path.Combine(Path.GetTempPath(), "dump_program.dbdmp")

        ' -e makes this run an export; the next run has no -e and imports into the table emptied
        ' in between.
        Run("-e", $"-impexname:""{dump}""", "-tblnames:dump_items", "-flavour:gallanix", "-silent")
        IxtelixDBExpImpApiTests.Exec("DELETE FROM [dump_items]")
        Run($"-impexname:""{dump}""", "-tblnames:dump_items", "-loadtype:o", "-silent")

        Assert.Equal(expected, IxtelixDBExpImpApiTests.ReadRows("dump_items"))

        ' -loadtype:o loads only into an empty table: a table that holds rows is left as it is.
        IxtelixDBExpImpApiTests.Exec("DELETE FROM [dump_items] WHERE [Name] IS NULL", "INSERT INTO [dump_items] ([Id], [Name]) VALUES ('0b6f3c1e-8d1a-4c55-9a39-2f7f2a5b1c09', 'only in the target')")
        ' The table now holds one dump row and one row that is not in the dump, so it is neither
        ' empty nor equal to the dump.
        Dim untouched = IxtelixDBExpImpApiTests.ReadRows("dump_items")
        Run($"-impexname:""{dump}""", "-tblnames:dump_items", "-loadtype:o", "-silent")
        Assert.Equal(untouched, IxtelixDBExpImpApiTests.ReadRows("dump_items"))
    End Sub

End Class
