Imports System.IO
Partial Public Module DatabaseInfoExtensions
    ''' <summary>
    ''' Gibt das gemeinsame Anwendungsdatenverzeichnis des Tools zurück
    ''' und legt es an, falls es nicht vorhanden ist
    ''' </summary>
    Public Function GetCommonAppDataPath() As String
        ' The folder sits under the machine-wide common application data folder, so every user of
        ' the machine shares it.
        Dim _RetPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        _RetPath = Path.Combine(_RetPath, "Ixtelix", "Tools", "DBInfo")

        If Not Directory.Exists(_RetPath) Then
            ' CreateDirectory also creates missing parent folders, so one call builds all three
            ' levels.
            Directory.CreateDirectory(_RetPath)
        End If

        Return _RetPath
    End Function

End Module
