Imports System.ComponentModel
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' Die Schema-Definitionsdatei (.dbdf) eines Produkts: seine Datenbankversionen mit Tabellen,
''' Spalten, Schlüsseln und Relationen, als XML gespeichert.
''' </summary>
<Serializable()>
<XmlRoot("DBDefinitionFile")>
Public Class DBDefinitionFile
  Inherits BaseObject

  Public Sub New()
  End Sub

  ''' <summary>
  ''' Liest die Definition aus einer Datei.
  ''' </summary>
  Public Sub New(filePath As String)
    Using strm As New FileStream(filePath, FileMode.Open, FileAccess.Read)
      Load(strm)
    End Using
  End Sub

  ''' <summary>
  ''' Liest die Definition aus ihrem Inhalt (z.B. einer eingebetteten Ressource).
  ''' </summary>
  Public Sub New(data As Byte())
    Using strm As New MemoryStream(data)
      Load(strm)
    End Using
  End Sub

  ''' <summary>
  ''' Der Name des Produkts; unter ihm steht die Version in ixtelix_sys_dbinfo.
  ''' </summary>
  <XmlAttribute()>
  Public Property Product As String
    Get
      Return GetData(Of String)("Product", "")
    End Get
    Set(value As String)
      SetData(Of String)("Product", value)
    End Set
  End Property

  <XmlElement("Group")>
  Public ReadOnly Property Groups As Groups
    Get
      If GetRelObject(Of Groups)("Groups") Is Nothing Then SetRelObject(Of Groups)("Groups", New Groups(Me))
      Return GetRelObject(Of Groups)("Groups")
    End Get
  End Property

  <XmlElement("DBVersion")>
  Public ReadOnly Property Versions As DBVersions
    Get
      If GetRelObject(Of DBVersions)("Versions") Is Nothing Then SetRelObject(Of DBVersions)("Versions", New DBVersions(Me))
      Return GetRelObject(Of DBVersions)("Versions")
    End Get
  End Property

  ''' <summary>
  ''' Solange gesetzt, stempeln Änderungen an den Versionen weder Benutzer noch Zeit.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public Property NoRunChangedEvent As Boolean

  ''' <summary>
  ''' Die Version mit der höchsten Nummer (Nothing ohne Versionen).
  ''' </summary>
  Public Function GetLastVersion() As DBVersion
    Return Versions.OrderByDescending(Function(ver) ver.Number).FirstOrDefault()
  End Function

  ''' <summary>
  ''' Die Ansicht der letzten Version: alle Tabellen aller Versionen ohne die gelöschten.
  ''' </summary>
  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property LastVersionWithAllTables As DBVersion
    Get
      Return GetLastVersion()?.View(True)
    End Get
  End Property

  Public Function GetAllTableNames() As List(Of String)
    Dim ver As DBVersion = LastVersionWithAllTables
    If ver Is Nothing Then Return New List(Of String)
    Return ver.ActiveTables.Select(Function(tbl) tbl.Name).ToList()
  End Function

  ''' <summary>
  ''' Ordnet die Tabellen einer Version nach Namen.
  ''' </summary>
  Public Sub AddSorting(version As DBVersion)
    If version Is Nothing Then Throw New ArgumentNullException(NameOf(version))
    version.Tables.Sort = "Name"
  End Sub

  Public Shared Function GetXmlWriterSettings() As XmlWriterSettings
    Return New XmlWriterSettings With {.Indent = True, .IndentChars = "  ", .Encoding = New UTF8Encoding(False)}
  End Function

  Public Sub Save(filePath As String)
    Using writer As XmlWriter = XmlWriter.Create(filePath, GetXmlWriterSettings())
      Dim xs As New XmlSerializer(GetType(DBDefinitionFile))
      xs.Serialize(writer, Me)
    End Using
  End Sub

  Private Sub Load(strm As Stream)
    Dim xs As New XmlSerializer(GetType(DBDefinitionFile))
    Dim loaded As DBDefinitionFile = DirectCast(xs.Deserialize(strm), DBDefinitionFile)
    NoRunChangedEvent = True
    Id = loaded.Id
    Product = loaded.Product
    Dim grps As List(Of Group) = loaded.Groups.ToList()
    Dim vers As List(Of DBVersion) = loaded.Versions.ToList()
    loaded.Groups.Clear()
    loaded.Versions.Clear()
    Groups.AddRange(grps)
    Versions.AddRange(vers)
    AcceptChanges()
    NoRunChangedEvent = False
  End Sub

End Class
