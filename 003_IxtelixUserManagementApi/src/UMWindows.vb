Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports System.Data
Imports Ixtelix.Data


''' <summary>
''' Tabelle: tblUMWindows. Table for store all the window names
''' </summary>
<DisplayName("Fester-Details"), Description("Tabelle: tblUMWindows. Table for store all the window names"), GridEditableAttribute(True), EntityClassMetadata(TableName:="tblUMWindows", DataTableName:="UMWindows", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindows
    Inherits Table(Of UMWindow, UserMngmtManager)

    ''' <summary>
    ''' Standard-Ctor mit Angabe des BasisManagers
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    Friend Sub New(manager As UserMngmtManager)
        MyBase.New(manager)
    End Sub

    ''' <summary>
    ''' Standard-Ctor wenn Daten aus der DB nicht übernommen werden sollen, da sie
    ''' z.B. von Elternobjekten bereitgestellt werden.
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="noLoadData">If TRUE, no data will be loaded from database</param>
    Friend Sub New(manager As UserMngmtManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen von Tabellen für eine Verwendung in ASP.Net MVC 
    ''' für das Model mit Sortierung auf dem Client
    ''' </summary>
    ''' <param name="manager">Der Manager für den Datenzugriff</param>
    ''' <param name="filterExpression">Ein Filterstring für den Zugriff auf den zugehörigen Manager (Where SQL-Statement)</param>
    ''' <param name="sort">Die Spaltennamen, die sortiert werden sollen, aufgetrennt mit Beistrich und mit angehängt ASC für aufsteigende Sortierung</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen von Tabellen für eine Verwendung in ASP.Net MVC 
    ''' für das Model. Die Sortierung wird nicht auf dem Client gemacht.
    ''' </summary>
    ''' <param name="manager">Der Manager für den Datenzugriff</param>
    ''' <param name="filterExpression">Ein Filterstring für den Zugriff auf den zugehörigen Manager (Where SQL-Statement)</param>
    Friend Sub New(manager As UserMngmtManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen einer "Sicht" für die Tabelle als Kopie der Basis-Tabelle
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="getList">Die Prozedur zum holen der Daten (List(Of T)) aus dem Basis-Manager</param>
    ''' <param name="sort">Die Spaltennamen, die sortiert werden sollen, aufgetrennt mit Beistrich und mit angehängt ASC für aufsteigende Sortierung 
    ''' (für Client Sicht normalerweise leer)</param>
    ''' <param name="sourceList">Die Tabelle, die als Quelle für Erstellung einer "Sicht" verwendet wird, wenn getList Nothing ist</param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindow)), sort As String, sourceList As UMWindows)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    ''' <summary>
    ''' Konstruktor zum anlegen einer "Sicht" für die Tabelle als Kopie der Basis-Tabelle mit Sortierung
    ''' </summary>
    ''' <param name="manager">Der Basis Manager, der für die Persistenz verantwortlich ist</param>
    ''' <param name="getList">Die Prozedur zum holen der Daten (List(Of T)) aus dem Basis-Manager</param>
    ''' <param name="sourceList">Die Tabelle, die als Quelle für Erstellung einer "Sicht" verwendet wird, wenn getList Nothing ist</param>
    Friend Sub New(manager As UserMngmtManager, getList As Func(Of IEnumerable(Of UMWindow)), sourceList As UMWindows)
        MyBase.New(manager, getList, "", sourceList)
    End Sub


    ''' <summary>
    ''' Der Basis Manager
    ''' </summary>
    ''' <value>The manager.</value>
    ''' <remarks>Wird für die Persistenz verwendet, auch bei allen ChildItems.</remarks>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property UserMngmtManager() As UserMngmtManager
        Get
            Return Me.Manager
        End Get
    End Property

    ''' <summary>
    ''' Primarykey is unique
    ''' </summary>
    ''' <param name="key">The value of the Primarykey</param>
    ''' <returns>Item if found or NOTHING</returns>
    Public Shadows Function ItemByPk(ByVal key As Guid) As UMWindow
        ' Shadows hides the base ItemByPk only for callers typed as UMWindows, and a call
        ' through a base-typed reference reaches the base method. An empty table returns
        ' Nothing before the query is built. The query would also yield Nothing, so this is
        ' only a short cut.
        If Me.Count <= 0 Then
            Return Nothing
        End If
        ' Object.Equals compares the two Guid values by value. The scan is linear over the
        ' loaded rows. If a key occurred twice in memory, FirstOrDefault would return the
        ' first in list order, and with no match it returns Nothing.
        Return (From itm In Me Where Object.Equals(itm.Key, key)).FirstOrDefault
    End Function
    ''' <summary>
    ''' WindowName is unique
    ''' </summary>
    ''' <param name="windowName">The value of the unique key WindowName</param>
    ''' <returns>Item if found or NOTHING</returns>
    Public Function ItemByUk(ByVal windowName As String) As UMWindow
        ' An empty table returns Nothing before the query is built.
        If Me.Count <= 0 Then
            Return Nothing
        End If
        ' Object.Equals on two strings compares their values ordinally and case-sensitively,
        ' so "Main" and "main" are different keys. The WindowName getter falls back to "", so
        ' passing Nothing matches no row. Uniqueness is declared only in the metadata, and
        ' this method returns the first match it meets.
        Return (From itm In Me Where Object.Equals(itm.WindowName, windowName)).FirstOrDefault
    End Function

End Class

''' <summary>
''' Tabelle: tblUMWindows. Table for store all the window names
''' </summary>
<DisplayName("Fester-Details"), Description("Tabelle: tblUMWindows. Table for store all the window names"), GridEditableAttribute(True), EntityClassMetadata(TableName:="tblUMWindows", DataTableName:="UMWindows", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=False)>
Public Class UMWindow
    Inherits DataRowObject(Of UserMngmtManager)

    Private _IsWindowFound As Boolean


    <DisplayName("Fenster zu Gruppenrechte"), Browsable(False)>
    Public ReadOnly Property UMWindowsToGroups() As UMWindowsToGroups
        Get
            ' The table is created on first read and cached under "UMWindowsToGroups". It is
            ' built with this window as parent, so it is filtered by this window's Key and
            ' rows inserted through it get WindowKey set. The filter captures Key at creation,
            ' and a later change to Key leaves the cached table on the old value.
            If Me.GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups") Is Nothing Then
                Me.SetRelObject("UMWindowsToGroups", New UMWindowsToGroups(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of UMWindowsToGroups)("UMWindowsToGroups")
        End Get
    End Property

    <DisplayName("Fenster zu Modulen Rechte"), Browsable(False)>
    Public ReadOnly Property UMWindowsToModules() As UMWindowsToModules
        Get
            ' Same create-once-and-cache pattern, stored under "UMWindowsToModules" and built
            ' with this window as argument.
            If Me.GetRelObject(Of UMWindowsToModules)("UMWindowsToModules") Is Nothing Then
                Me.SetRelObject("UMWindowsToModules", New UMWindowsToModules(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of UMWindowsToModules)("UMWindowsToModules")
        End Get
    End Property

    <DisplayName("Tabs-Details"), Browsable(False)>
    Public ReadOnly Property UMTabs() As UMTabs
        Get
            ' Same create-once-and-cache pattern, stored under "UMTabs" and built with this
            ' window as argument.
            If Me.GetRelObject(Of UMTabs)("UMTabs") Is Nothing Then
                Me.SetRelObject("UMTabs", New UMTabs(Me.Manager, Me))
            End If
            Return Me.GetRelObject(Of UMTabs)("UMTabs")
        End Get
    End Property


    ''' <summary>
    ''' PK-Feld: Key
    ''' </summary>
    <DisplayName("Key"), Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>"), Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False), EntityMemberMetadata(fieldName:="Key", usage:=Usage.Hidden, noSearch:=True, noFilter:=True, isPrimaryKey:=True), Editable(True), Browsable(True)>
    Public Property [Key]() As Guid
        Get
            Return Me.GetRowValue(Of Guid)("Key")
        End Get

        Set(value As Guid)
            Me.SetRowValue(Of Guid)("Key", value)
        End Set

    End Property

    ''' <summary>
    ''' Unique, Nullable DB-Field: WindowName, max. length=250
    ''' </summary>
    <DisplayName("Fenster Name"), Description("Feld: WindowName. <caption=Fenster Name> <fielduse=edit> <prompt=Name des Fensters> <sort=2>"), Display(Name:="Fenster Name", ShortName:="Fenster Name", Prompt:="Name des Fensters", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="WindowName", usage:=Usage.Edit, maxLength:=250, isUnique:=True), Editable(True), Browsable(True)>
    Public Property WindowName() As String
        Get
            ' Returns "" instead of Nothing for a null column. ItemByUk, TabItemInfos and
            ' ToString all see this string form.
            Return Me.GetRowValue(Of String)("WindowName", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("WindowName", value)
        End Set
    End Property
    ''' <summary>
    ''' Nullable DB-Field: WindowTitle, max. length=150
    ''' </summary>
    <DisplayName("Fenster Title"), Description("Feld: WindowTitle. <caption=Fenster Title> <fielduse=edit> <prompt=Title des Fentster> <sort=3>"), Display(Name:="Fenster Title", ShortName:="Fenster Title", Prompt:="Title des Fentster", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="WindowTitle", usage:=Usage.Edit, maxLength:=150), Editable(True), Browsable(True)>
    Public Property WindowTitle() As String
        Get
            ' There is no fallback here, unlike WindowName, yet an unset WindowTitle reads as "" too.
            Return Me.GetRowValue(Of String)("WindowTitle")
        End Get

        Set(value As String)
            Me.SetRowValue(Of String)("WindowTitle", value)
        End Set

    End Property

    ''' <summary>
    ''' NOT Nullable DB-Field: DateEdited
    ''' </summary>
    <DisplayName("Aenderungsdatum"), Description("Feld: DateEdited. <caption=Aenderungsdatum> <fielduse=view> <prompt=Aenderungsdatum> <sort=4>"), Display(Name:="Aenderungsdatum", ShortName:="Aenderungsdatum", Prompt:="Aenderungsdatum", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="DateEdited", usage:=Usage.View), Editable(False), Browsable(True)>
    Public Property DateEdited() As DateTime
        Get
            ' 1900-01-01 is returned when the column holds no value, so callers compare
            ' against that date rather than testing for DBNull.
            Return Me.GetRowValue(Of DateTime)("DateEdited", New Date(1900, 1, 1))
        End Get

        Set(value As DateTime)
            Me.SetRowValue(Of DateTime)("DateEdited", value)
        End Set

    End Property

    ''' <summary>
    ''' Nullable DB-Field: UserEdited, max. length=25
    ''' </summary>
    <DisplayName("Erfasser"), Description("Feld: UserEdited. <caption=Erfasser> <fielduse=view> <prompt=Erfasser> <sort=5>"), Display(Name:="Erfasser", ShortName:="Erfasser", Prompt:="Erfasser", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True), EntityMemberMetadata(fieldName:="UserEdited", usage:=Usage.View, maxLength:=25), Editable(False), Browsable(True)>
    Public Property UserEdited() As String
        Get
            Return Me.GetRowValue(Of String)("UserEdited", "")
        End Get
        Set(value As String)
            Me.SetRowValue(Of String)("UserEdited", value)
        End Set
    End Property

    ''' <summary>
    ''' Der Basis Manager
    ''' </summary>
    ''' <value>The manager.</value>
    ''' <remarks>Wird für die Persistenz verwendet, auch bei allen ChildItems.</remarks>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine & _
              "Please use the ""Manager"" property from now on!"), Browsable(False), [ReadOnly](True)> _
    Public ReadOnly Property UserMngmtManager() As UserMngmtManager
        Get
            Return Me.Manager
        End Get
    End Property


    ''' <summary>
    ''' Property für eine Himmelsrichtung: Ich selbst
    ''' </summary>
    ''' <value>Myself</value>
    <Browsable(True), [ReadOnly](True)>
    Public ReadOnly Property Myself() As UMWindow
        Get
            Return Me
        End Get

    End Property

    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' IsWindowFound is held in a plain field, not a row column, so it starts False for
        ' every new instance and is not part of the row data.
        Me.IsWindowFound = False
        ' The creation time and the operating-system user of the running process are stamped
        ' when the object is created.
        Me.DateEdited = Date.Now
        Me.UserEdited = Environment.UserName
    End Sub

    ''' <summary>
    ''' Eine List um die Tabs für das Window
    ''' </summary>
    Public ReadOnly Property TabItemInfos() As ObservableCollection(Of UMTab)
        Get
            ' A new collection is built on every read, so adding or removing items in the
            ' returned collection does not change Manager.UMTabs. Each read rescans the whole
            ' manager table.
            Dim result As New ObservableCollection(Of UMTab)

            Dim coll As New List(Of UMTab)
            For Each UsetItem As UMTab In Me.Manager.UMTabs
                ' Tabs are matched by WindowName, not by window Key, so changing this window's
                ' WindowName detaches it from tabs that still carry the old name. The VB "="
                ' used here follows the project's Option Compare setting (this file sets
                ' none), unlike the Object.Equals used by ItemByUk.
                If UsetItem.WindowName = Me.WindowName Then
                    coll.Add(UsetItem)
                End If
            Next
            ' Order By is stable in LINQ to Objects, so tabs with equal TabDisplayName keep
            ' their order from Manager.UMTabs. Example: tabs read as "B", "A"(1), "A"(2) come
            ' out "A"(1), "A"(2), "B".
            coll = (From UMTabItem In coll Order By UMTabItem.TabDisplayName).ToList
            For Each item As UMTab In coll
                result.Add(item)
            Next

            Return result
        End Get
    End Property


    ''' <summary>
    ''' Gibt zurück, ob das Window als Modul Window gefunden wurde
    ''' </summary>
    ''' <value>true, wenn gefunden. Andernfalls false</value>
    Public Property IsWindowFound As Boolean
        Get
            Return _IsWindowFound
        End Get
        Set(value As Boolean)
            _IsWindowFound = value
        End Set
    End Property

    ''' <summary>
    ''' Typische Darstellung eines DB-Satzes
    ''' </summary>
    ''' <returns>Aufbereitete Darstellung</returns>
    Public Overrides Function ToString() As String
        ' Shows WindowName, which is "" for a null column, so the display text can be empty.
        Return Me.WindowName
    End Function

    ''' <summary>
    ''' Validierung der Werte des Datenobjektes. Ev. von Childs.
    ''' </summary>
    ''' <returns>TRUE wenn alles ok ist, FALSE wenn ein Wert ungültig ist</returns>
    Protected Overrides Function Validating() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Löschen von zusammengesetzten Objekten oder andere Dinge, 
    ''' die als Datenbankoperationen gemacht werden müssen,
    ''' muss in dieser Methode gemacht werden
    ''' </summary>
    ''' <returns>TRUE wenn erfolgreich, andernfalls Exception oder FALSE eingeben</returns>
    Protected Overrides Function DeleteReferenceData() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Speichern von zusammengesetzten Objekten oder andere Dinge, 
    ''' die als Datenbankoperationen gemacht werden müssen,
    ''' muss in dieser Methode gemacht werden
    ''' </summary>
    ''' <returns>TRUE wenn erfolgreich, andernfalls Exception oder FALSE eingeben</returns>
    Protected Overrides Function SaveReferenceData() As Boolean

        Return True
    End Function

End Class
