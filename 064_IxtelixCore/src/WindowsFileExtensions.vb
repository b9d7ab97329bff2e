Imports Microsoft.Win32

Public Module WindowsFileExtensions

    ''' <summary>
    ''' Gibt das Programm zurück, mit dem Windows Dateien der Endung (z.B. ".rpt") öffnet, oder "",
    ''' wenn keines eingetragen ist.
    ''' </summary>
    Public Function GetAssociatedProgram(fileExtension As String) As String
        If String.IsNullOrWhiteSpace(fileExtension) Then Throw New ArgumentNullException("fileExtension")
        If Not fileExtension.StartsWith(".") Then fileExtension = "." & fileExtension
        Dim progId As String
        Using extKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(fileExtension)
            progId = If(extKey Is Nothing, Nothing, TryCast(extKey.GetValue(""), String))
        End Using
        If String.IsNullOrEmpty(progId) Then Return ""
        Dim command As String
        Using cmdKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(progId & "\shell\open\command")
            command = If(cmdKey Is Nothing, Nothing, TryCast(cmdKey.GetValue(""), String))
        End Using
        If String.IsNullOrEmpty(command) Then Return ""
        ' The command line holds the program, often in quotes, followed by its arguments ("%1").
        command = command.Trim()
        If command.StartsWith("""") Then
            Dim endQuote As Integer = command.IndexOf(""""c, 1)
            Return If(endQuote > 0, command.Substring(1, endQuote - 1), command.Trim(""""c))
        End If
        Dim exeEnd As Integer = command.IndexOf(".exe", StringComparison.OrdinalIgnoreCase)
        Return If(exeEnd > 0, command.Substring(0, exeEnd + 4), command.Split(" "c)(0))
    End Function

End Module
