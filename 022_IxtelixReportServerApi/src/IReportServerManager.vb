Imports System.ComponentModel

''' <summary>
''' Definition der Properties und Methoden des <see cref="ReportServerManager"/>
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")> _
Public Interface IReportServerManager

#Region " Definition Properties "

  ''' <summary>
  ''' Name des aktuell angemeldeten Users
  ''' </summary>
  ''' <value>Type: <see cref="String"/></value>
  Property CurrentUser As String

  ''' <summary>
  ''' ID der aktuell gestarteten Anwendung.
  ''' Noch nicht oder unbekannt wird die ID auf 0 gesetzt.
  ''' </summary>
  ''' <value>Type: <see cref="integer"/></value>
  Property AppId As Integer

#End Region

#Region " Zugriff auf die ... "

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Favorite"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="Favorites"/></value>
  ''' <returns>Returns the <see cref="Favorites"/>-Collection</returns>
  ReadOnly Property Favorites As Favorites

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Favorite"/>-Tabelle.
  ''' </summary>
  ''' <returns>Returns the <see cref="Favorites"/>-Collection.</returns>
  ''' <remarks>Mit '<c>this</c>'-keyword kann auf gecachete <see cref="Favorites"/>-Collection zugegriffen werden.<br/>
  ''' 'noLoadData' <paramref name="noLoadData">- Gibt an, ob initial die Daten geladen werden sollen oder nicht.
  ''' <list type="bullet">
  ''' <item>Unspecified or <c>False</c> - default</item>
  ''' <item><c>True</c> - Same as Calling Load() by yourself.</item>
  ''' </list></param>
  ''' </remarks>
  Default ReadOnly Property FavoritesNld(noLoadData As Boolean) As Favorites

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParamDetSelection"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="ParamDetSelections"/></value>
  ''' <returns>Returns the <see cref="ParamDetSelections"/>-Collection</returns>
  ReadOnly Property ParamDetSelections As ParamDetSelections

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParamDetSelection"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="ParamDetSelections"/>-Collection</returns>
  ReadOnly Property ParamDetSelectionsNld(noLoadData As Boolean) As ParamDetSelections

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParameterDetail"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="ParameterDetails"/></value>
  ''' <returns>Returns the <see cref="ParameterDetails"/>-Collection</returns>
  ReadOnly Property ParameterDetails As ParameterDetails

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParameterDetail"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="ParameterDetails"/>-Collection</returns>
  ReadOnly Property ParameterDetailsNld(noLoadData As Boolean) As ParameterDetails

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Parameter"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="Parameters"/></value>
  ''' <returns>Returns the <see cref="Parameters"/>-Collection</returns>
  ReadOnly Property Parameters As Parameters

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Parameter"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="Parameters"/>-Collection</returns>
  ReadOnly Property ParametersNld(noLoadData As Boolean) As Parameters

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParameterType"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="ParameterTypes"/></value>
  ''' <returns>Returns the <see cref="ParameterTypes"/>-Collection</returns>
  ReadOnly Property ParameterTypes As ParameterTypes

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ParameterType"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="ParameterTypes"/>-Collection</returns>
  ReadOnly Property ParameterTypesNld(noLoadData As Boolean) As ParameterTypes

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Report"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="Reports"/></value>
  ''' <returns>Returns the <see cref="Reports"/>-Collection</returns>
  ReadOnly Property Reports As Reports

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Report"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="Reports"/>-Collection</returns>
  ReadOnly Property ReportsNld(noLoadData As Boolean) As Reports

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ReportSort"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="ReportSorts"/></value>
  ''' <returns>Returns the <see cref="ReportSorts"/>-Collection</returns>
  ReadOnly Property ReportSorts As ReportSorts

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ReportSort"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="ReportSorts"/>-Collection</returns>
  ReadOnly Property ReportSortsNld(noLoadData As Boolean) As ReportSorts

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ReportTree"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="ReportTrees"/></value>
  ''' <returns>Returns the <see cref="ReportTrees"/>-Collection</returns>
  ReadOnly Property ReportTrees As ReportTrees

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="ReportTree"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="ReportTrees"/>-Collection</returns>
  ReadOnly Property ReportTreesNld(noLoadData As Boolean) As ReportTrees

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Table"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="Tables"/></value>
  ''' <returns>Returns the <see cref="Tables"/>-Collection</returns>
  ReadOnly Property Tables As Tables

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="Table"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="Tables"/>-Collection</returns>
  ReadOnly Property TablesNld(noLoadData As Boolean) As Tables

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="TextVar"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="TextVars"/></value>
  ''' <returns>Returns the <see cref="TextVars"/>-Collection</returns>
  ReadOnly Property TextVars As TextVars

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="TextVar"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="TextVars"/>-Collection</returns>
  ReadOnly Property TextVarsNld(noLoadData As Boolean) As TextVars

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="View"/>-Tabelle.
  ''' </summary>
  ''' <value>Type: <see cref="Views"/></value>
  ''' <returns>Returns the <see cref="Views"/>-Collection</returns>
  ReadOnly Property Views As Views

  ''' <summary>
  ''' ReportServer-Manager - Kontextklasse für die <see cref="View"/>-Tabelle.
  ''' </summary>
  ''' <param name="noLoadData">Gibt an, ob initial die Daten geladen werden sollen oder nicht.</param>
  ''' <returns>Returns the <see cref="Views"/>-Collection</returns>
  ReadOnly Property ViewsNld(noLoadData As Boolean) As Views

#End Region

End Interface
