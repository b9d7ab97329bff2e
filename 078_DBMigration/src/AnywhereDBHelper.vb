Imports System.IO
Imports Ixtelix.Data.Info

''' <summary>
''' Hilfen für SQL-Anywhere-Datenbanken (dateibasiert).
''' </summary>
Friend Module AnywhereDBHelper

  ''' <summary>
  ''' Eine SQL-Anywhere-Datenbank, deren Transaktionslog (Datenbankname.log neben der Datei) fehlt,
  ''' bekommt es mit dblog neu gesetzt; andere Datenbanken bleiben unberührt.
  ''' </summary>
  Public Function FixAnyLogfile(sysDBInfo As DBInfoBase) As Boolean
    If sysDBInfo Is Nothing Then Throw New ArgumentNullException(NameOf(sysDBInfo))
    If sysDBInfo.DBAppType <> DBAppType.Anywhere Then Return True
    If Not File.Exists(sysDBInfo.DBFile) Then Return False

    Dim logFile As String = Path.ChangeExtension(sysDBInfo.DBFile, ".log")
    If File.Exists(logFile) Then Return True
    Return RunCMD($"dblog -t ""{logFile}"" ""{sysDBInfo.DBFile}""", False, True) = 0
  End Function

End Module
