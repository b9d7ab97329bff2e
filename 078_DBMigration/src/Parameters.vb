Imports System.ComponentModel
Imports System.IO
Imports Ixtelix.Data.Core
Imports Ixtelix.Data.Info
Imports Ixtelix.Entity.DBShema

''' <summary>
''' Die Parameter eines Migrationslaufs: von der Befehlszeile (Main.ReadArguments) oder aus dem
''' Parameter-Dialog. EndEdit prüft sie; die Fehler stehen danach in ErrorMsgs.
''' </summary>
Public Class Parameters
  Inherits BaseObject

  ''' <summary>
  ''' This is created on the first DBInfo read and kept afterwards. Later changes to the connection
  ''' properties do not rebuild it, so read DBInfo only once the connection is settled.
  ''' </summary>
  Private _dbInfo As DatabaseInfo
  ''' <summary>
  ''' This is created on the first DBDefinition read and discarded by the DBShemaFilePath setter.
  ''' </summary>
  Private _dbDefinition As DBDefinitionFile

  <Category("Schema"), Description("Die Schema-Definitionsdatei (.dbdf).")>
  Public Property DBShemaFilePath As String
    Get
      Return GetData(Of String)("DBShemaFilePath")
    End Get
    Set(value As String)
      SetData("DBShemaFilePath", value)
      ' Dropping the cached definition makes the next DBDefinition read load the new file.
      _dbDefinition = Nothing
    End Set
  End Property

  <Category("Verbindung"), Description("sql, odbc oder oledb (-provider:).")>
  Public Property Provider As String
    Get
      ' With nothing stored, the provider is "sql". ProviderName parses this text ignoring case.
      Return GetData(Of String)("Provider", "sql")
    End Get
    Set(value As String)
      SetData("Provider", value)
    End Set
  End Property

  <Category("Verbindung"), Description("Der Datenbankserver (-sqlsrv:).")>
  Public Property SqlServer As String
    Get
      Return GetData(Of String)("SqlServer")
    End Get
    Set(value As String)
      SetData("SqlServer", value)
    End Set
  End Property

  <Category("Verbindung"), Description("Die Datenbank (-db:).")>
  Public Property Database As String
    Get
      Return GetData(Of String)("Database")
    End Get
    Set(value As String)
      SetData("Database", value)
    End Set
  End Property

  <Category("Verbindung"), Description("Der Benutzer (-uid:).")>
  Public Property UserName As String
    Get
      Return GetData(Of String)("UserName")
    End Get
    Set(value As String)
      SetData("UserName", value)
    End Set
  End Property

  ''' <summary>
  ''' PasswordPropertyText makes the PropertyGrid mask the value.
  ''' </summary>
  <Category("Verbindung"), Description("Das Passwort (-pwd:)."), PasswordPropertyText(True)>
  Public Property Password As String
    Get
      Return GetData(Of String)("Password")
    End Get
    Set(value As String)
      SetData("Password", value)
    End Set
  End Property

  <Category("Verbindung"), Description("Windows-Anmeldung (-trust).")>
  Public Property Trusted As Boolean
    Get
      Return GetData(Of Boolean)("Trusted")
    End Get
    Set(value As Boolean)
      SetData("Trusted", value)
    End Set
  End Property

  ''' <summary>
  ''' Die angegebene Verbindungszeichenfolge (-conn:), sonst die aus Server, Datenbank und Anmeldung.
  ''' </summary>
  <Category("Verbindung"), Description("Die ganze Verbindungszeichenfolge (-conn:); sonst wird sie aus Server, Datenbank und Anmeldung gebildet.")>
  Public Property ConnectionString As String
    Get
      Dim value As String = GetData(Of String)("ConnectionString")
      ' A blank stored value never comes back as such. The getter falls back to the string built
      ' from server, database and login, so Validating and DBInfo see the effective connection.
      Return If(String.IsNullOrWhiteSpace(value), GetConnectionString(), value)
    End Get
    Set(value As String)
      SetData("ConnectionString", value)
    End Set
  End Property

  <Category("Ausgabe"), Description("Log-Datei oder -Ordner (-log:).")>
  Public Property LogFilePath As String
    Get
      Return GetData(Of String)("LogFilePath")
    End Get
    Set(value As String)
      SetData("LogFilePath", value)
    End Set
  End Property

  <Category("Ausgabe"), Description("Die Datei für das SQL-Skript (-script:).")>
  Public Property SqlScriptFilePath As String
    Get
      Return GetData(Of String)("SqlScriptFilePath")
    End Get
    Set(value As String)
      SetData("SqlScriptFilePath", value)
    End Set
  End Property

  <Category("Ausgabe"), Description("Nur das SQL-Skript schreiben, nicht ausführen (-script:).")>
  Public Property CreateScript As Boolean
    Get
      Return GetData(Of Boolean)("CreateScript")
    End Get
    Set(value As Boolean)
      SetData("CreateScript", value)
    End Set
  End Property

  <Category("Prüfung"), Description("Die Versionsprüfung übergehen und das Schema mit der Datenbank vergleichen (-chkshema).")>
  Public Property CheckDatabaseShema As Boolean
    Get
      Return GetData(Of Boolean)("CheckDatabaseShema")
    End Get
    Set(value As Boolean)
      SetData("CheckDatabaseShema", value)
    End Set
  End Property

  <Category("Prüfung"), Description("Nur prüfen und protokollieren (-chkonly).")>
  Public Property CheckOnly As Boolean
    Get
      Return GetData(Of Boolean)("CheckOnly")
    End Get
    Set(value As Boolean)
      SetData("CheckOnly", value)
    End Set
  End Property

  <Category("Tabellen"), Description("Auch Tabellen älterer Versionen anlegen, die in der Datenbank fehlen (-createtbl).")>
  Public Property CreateTables As Boolean
    Get
      Return GetData(Of Boolean)("CreateTables")
    End Get
    Set(value As Boolean)
      SetData("CreateTables", value)
    End Set
  End Property

  <Category("Tabellen"), Description("Relationen ohne Prüfung der vorhandenen Daten anlegen (-relnocheck).")>
  Public Property RelNoCheck As Boolean
    Get
      Return GetData(Of Boolean)("RelNoCheck")
    End Get
    Set(value As Boolean)
      SetData("RelNoCheck", value)
    End Set
  End Property

  <Category("Tabellen"), Description("Keine Relationen anlegen (-norel).")>
  Public Property NoRelations As Boolean
    Get
      Return GetData(Of Boolean)("NoRelations")
    End Get
    Set(value As Boolean)
      SetData("NoRelations", value)
    End Set
  End Property

  <Category("Tabellen"), Description("Verwaiste Fremdschlüssel-Daten korrigieren (-fixRelData).")>
  Public Property FixRelationData As Boolean
    Get
      Return GetData(Of Boolean)("FixRelationData")
    End Get
    Set(value As Boolean)
      SetData("FixRelationData", value)
    End Set
  End Property

  <Category("Ausführung"), Description("Zeitlimit eines Befehls in Sekunden (-timeout:).")>
  Public Property CmdTimeout As Integer
    Get
      ' Default of 600 seconds when nothing is stored. Migrate passes it as the CommandTimeout of
      ' the script run.
      Return GetData(Of Integer)("CmdTimeout", 600)
    End Get
    Set(value As Integer)
      SetData("CmdTimeout", value)
    End Set
  End Property

  <Category("Ausführung"), Description("Ohne Rückfragen und Meldungen (-silent).")>
  Public Property Silent As Boolean
    Get
      Return GetData(Of Boolean)("Silent")
    End Get
    Set(value As Boolean)
      SetData("Silent", value)
    End Set
  End Property

  <Category("Ausführung"), Description("Testlauf: das Skript wird ausgeführt und zurückgenommen (-test).")>
  Public Property IsTest As Boolean
    Get
      Return GetData(Of Boolean)("IsTest")
    End Get
    Set(value As Boolean)
      SetData("IsTest", value)
    End Set
  End Property

  ''' <summary>
  ''' Die Version, die in der Datenbank stand (0 = neue Datenbank).
  ''' </summary>
  <Browsable(False)>
  Public Property OldDBVerNr As Integer

  <Browsable(False)>
  Public ReadOnly Property ProviderName As ProviderName
    Get
      Dim value As ProviderName
      ' Unknown or empty provider text yields None. Validating reports that, and
      ' GetConnectionString then returns an empty string.
      If [Enum].TryParse(Provider, True, value) Then Return value
      Return ProviderName.None
    End Get
  End Property

  <Browsable(False)>
  Public ReadOnly Property DBInfo As DatabaseInfo
    Get
      ' DatabaseInfo is built from the effective ConnectionString, which is either the explicit
      ' one or the built one.
      If _dbInfo Is Nothing Then _dbInfo = New DatabaseInfo(ProviderName, ConnectionString, False, False)
      Return _dbInfo
    End Get
  End Property

  <Browsable(False)>
  Public ReadOnly Property DBDefinition As DBDefinitionFile
    Get
      ' The file is read from DBShemaFilePath on first access. Validating checks beforehand that
      ' the file exists.
      If _dbDefinition Is Nothing Then _dbDefinition = New DBDefinitionFile(DBShemaFilePath)
      Return _dbDefinition
    End Get
  End Property

  ''' <summary>
  ''' Die Verbindungszeichenfolge: die angegebene (-conn:) oder die aus Server, Datenbank und Anmeldung.
  ''' </summary>
  Public Function GetConnectionString() As String
    ' This reads the raw stored value, not the ConnectionString property, because that getter
    ' calls this function and would otherwise recurse endlessly.
    Dim value As String = GetData(Of String)("ConnectionString")
    If Not String.IsNullOrWhiteSpace(value) Then Return value
    ' Without a server or a known provider there is nothing to build. The empty result makes
    ' Validating report a missing connection.
    If String.IsNullOrWhiteSpace(SqlServer) OrElse ProviderName = ProviderName.None Then Return ""
    Dim helper As New DbConnectionStringHelper(ProviderName) With {.DbServer = SqlServer, .Database = Database}
    ' With Windows login, the user name and password are not passed to the helper.
    If Trusted Then
      helper.IsTrusted = True
    Else
      helper.UserName = UserName
      helper.Password = Password
    End If
    Return helper.ConnectionString
  End Function

  Protected Overrides Function Validating() As Boolean
    ' All three checks run even after a failure, so the user sees every error at once through
    ' ErrorMsgs.
    If String.IsNullOrWhiteSpace(DBShemaFilePath) OrElse Not File.Exists(DBShemaFilePath) Then
      SetColumnError("Es muss eine vorhandene Schemadatei (.dbdf) angegeben werden.", NameOf(DBShemaFilePath))
    End If
    If ProviderName = ProviderName.None Then
      SetColumnError("Gültige Werte sind: sql, odbc oder oledb.", NameOf(Provider))
    End If
    ' Because the getter falls back to the built string, either -conn: or a server with a valid
    ' provider satisfies this check.
    If String.IsNullOrWhiteSpace(ConnectionString) Then
      SetColumnError("Es muss eine Verbindung zu einer Datenbank angegeben werden.", NameOf(ConnectionString))
    End If
    ' The result is true only when none of the checks above set a column error.
    Return Not HasErrors
  End Function

End Class
