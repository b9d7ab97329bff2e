''' <summary>
''' Export Einstellungen
''' </summary>
Public Interface IExportSettings

  ''' <summary>
  ''' Vorgeschlagener Export-Pfad
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property ExportPath As String

  ''' <summary>
  ''' Vorgeschlagener Export-Dateiname
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property ExportFileName As String

  ''' <summary>
  ''' Gibt an, ob der Dateiname mit Datum Prefix versehen werden soll
  ''' </summary>
  ''' <value>Type: <see cref="Boolean"/></value>
  Property ExportAddDatePrefix As Boolean

  ''' <summary>
  ''' Format des Datum PreFix, default word yyyy-MM-dd_
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property ExportPrefixDateFormat As String

  ''' <summary>
  ''' Sollen die exportierten Daten direkt geöffnet werden
  ''' </summary>
  ''' <value>Type: <see cref="Boolean"/></value>
  Property ExportAutoOpen As Boolean

  ''' <summary>
  ''' Programm mit welchem die Daten geöffnet werden sollen
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property ExportOpenWith As String

End Interface
