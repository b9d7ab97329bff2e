Imports System.Text

''' <summary>
''' Konvertiert alle historischen Versionen der DBImpExp-Dump-Kopfzeile in die aktuelle.
''' </summary>
Friend NotInheritable Class LegacyDumpHeaderConverter
#Region "Konstruktor"

  ''' <summary>
  ''' Private constructor. Only shared members are used.
  ''' </summary>
  Private Sub New()
    'Standardkonstruktor unterdrücken.
  End Sub

#End Region

#Region "Methoden"

  ''' <summary>
  ''' Prüft ob Dump-Kopfzeile aus der gegebenen Liste mit Werten konvertiert werden kann.
  ''' </summary>
  Friend Shared Function CanConvert(values As List(Of String)) As Boolean
    If values Is Nothing Then Return False
    Return values.Count = 8 OrElse values.Count = 9 OrElse values.Count = 16
  End Function

  ''' <summary>
  ''' Konvertiert Dump-Kopfzeile aus der gegebenen Liste mit Werten.
  ''' </summary>
  Friend Shared Function Convert(values As List(Of String)) As DumpHeader
    If values Is Nothing Then Throw New ArgumentNullException("values")
    If values.Count = 8 Then Return LegacyDumpHeaderConverter.ConvertEightFieldHeader(values)
    If values.Count = 9 Then Return LegacyDumpHeaderConverter.ConvertNineFieldHeader(values)
    If values.Count = 16 Then Return LegacyDumpHeaderConverter.ConvertSixteenFieldHeader(values)
    ' Any other count is rejected, so call CanConvert first.
    Throw New ArgumentException(GlobalStrings.ErrInvalidArraySize, "values")
  End Function

  ''' <summary>
  ''' Konvertiert die Header-Zeile des Dump mit 8 Feldern.
  ''' </summary>
  Private Shared Function ConvertEightFieldHeader(values As List(Of String)) As DumpHeader
    Dim result = New DumpHeader()
    Dim errTxt As String = String.Empty

    result.CompanyNr = ParseInteger(values(0), 1, errTxt, 0)
    result.BusinessYearNr = ParseInteger(values(1), 2, errTxt, 0)
    result.Flavour = ParseInteger(values(2), 3, errTxt, 0)
    result.FlavourName = values(3)
    result.ExportDate = ParseDate(values(4), 5, errTxt, Date.MinValue)
    result.DBName = values(5)
    result.DBAppName = values(6)
    result.DBAppVersion = values(7)

    LegacyDumpHeaderConverter.ThrowIfInvalid(errTxt)

    Return result
  End Function

  ''' <summary>
  ''' Konvertiert die Header-Zeile des Dump mit 9 Feldern.
  ''' </summary>
  Private Shared Function ConvertNineFieldHeader(values As List(Of String)) As DumpHeader
    ' Only this layout sets TextEncoding. Encoding.Default is the system ANSI code page on .NET
    ' Framework.
    Dim result = New DumpHeader() With {
        .TextEncoding = Encoding.Default
      }
    Dim errTxt As String = String.Empty

    ' An empty option code becomes -1, unlike the other numbers, which become 0.
    result.OptionCode = ParseInteger(values(0), 1, errTxt, -1)
    result.CompanyNr = ParseInteger(values(1), 2, errTxt, 0)
    result.BusinessYearNr = ParseInteger(values(2), 3, errTxt, 0)
    result.CompanyName = values(3)
    result.OptionCodeInfo = values(4)
    result.DbShemaVersion = ParseInteger(values(5), 6, errTxt, 0)
    result.AppVersion = values(6)

    LegacyDumpHeaderConverter.ThrowIfInvalid(errTxt)

    Return result
  End Function

  ''' <summary>
  ''' Konvertiert die Header-Zeile des Dump mit 16 Feldern.
  ''' </summary>
  Private Shared Function ConvertSixteenFieldHeader(values As List(Of String)) As DumpHeader
    Dim result = New DumpHeader()
    Dim errTxt As String = String.Empty

    result.OptionCode = ParseInteger(values(0), 1, errTxt, -1)
    result.CompanyNr = ParseInteger(values(1), 2, errTxt, 0)
    result.BusinessYearNr = ParseInteger(values(2), 3, errTxt, 0)
    result.CompanyName = values(3)
    result.OptionCodeInfo = values(4)
    result.DbShemaVersion = ParseInteger(values(5), 6, errTxt, 0)
    ' Keeps the raw text next to the parsed number. For example, "012" gives 12 and "012".
    result.DbShemaVersionText = values(5)
    result.AppVersion = values(6)
    result.Flavour = ParseInteger(values(9), 10, errTxt, 0)
    result.FlavourName = values(10)
    result.ExportDate = ParseDate(values(11), 12, errTxt, Date.MinValue)
    result.DBName = values(12)
    result.SqlServer = values(13)
    result.DBAppName = values(14)
    result.DBAppVersion = values(15)

    LegacyDumpHeaderConverter.ThrowIfInvalid(errTxt)

    Return result
  End Function

  ''' <summary>
  ''' Wandelt Zeichenfolge in Integer. 
  ''' </summary>
  ''' <remarks>
  ''' Im Fehlerfall wird die Nummer zum Fehlertext hinzugefügt. 
  ''' </remarks>
  Private Shared Function ParseInteger(value As String, fieldNumber As Integer, ByRef errTxt As String, emptyValue As Integer) As Integer
    If String.IsNullOrWhiteSpace(value) Then Return emptyValue
    Dim i As Integer
    If Integer.TryParse(value, i) Then Return i
    LegacyDumpHeaderConverter.AppendError(errTxt, String.Format(GlobalStrings.ErrConvertFieldToInteger, fieldNumber))
    Return emptyValue
  End Function

  ''' <summary>
  ''' Wandelt Zeichenfolge in System.DateTime. 
  ''' </summary>
  ''' <remarks>
  ''' Im Fehlerfall wird die Nummer zum Fehlertext hinzugefügt. 
  ''' </remarks>
  Private Shared Function ParseDate(value As String, fieldNumber As Integer, ByRef errTxt As String, emptyValue As Date) As Date
    If String.IsNullOrWhiteSpace(value) Then Return emptyValue
    Dim d As DateTime
    ' TryParse uses the current culture, so the accepted date formats depend on the machine's
    ' settings.
    If DateTime.TryParse(value, d) Then Return d
    LegacyDumpHeaderConverter.AppendError(errTxt, String.Format(GlobalStrings.ErrConvertFieldToDate, fieldNumber))
    Return emptyValue
  End Function

  Private Shared Sub AppendError(ByRef errTxt As String, message As String)
    ' Messages are separated by CRLF.
    If errTxt <> String.Empty Then errTxt &= vbCrLf
    errTxt &= message
  End Sub

  ''' <summary>
  ''' Löst die Ausnahme aus, falls es einen Lesefehler im Kopf gab. 
  ''' </summary>
  Private Shared Sub ThrowIfInvalid(errTxt As String)
    ' Throws one ArgumentException holding all collected messages, with "data" as the parameter
    ' name.
    If errTxt <> String.Empty Then Throw New ArgumentException(errTxt, "data")
  End Sub

#End Region
End Class
