Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Security.Principal
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml.Serialization
Imports Ixtelix.Core
Imports Ixtelix.Windows.Tools

''' <summary>
''' Verwaltet die Spalteneinstellungen (Reihenfolge, Sichtbarkeit, Tabulator) der DataGrids mit
''' DgManager: je Benutzer (DgSettings.xml im lokalen Anwendungsordner) und global
''' (DgSettings.xml im gemeinsamen Anwendungsordner, nur im Admin-Modus änderbar).
''' </summary>
Public NotInheritable Class DgManager

    ''' <summary>
    ''' User and global settings share this file name; only the folder differs.
    ''' </summary>
    Private Const FileName As String = "DgSettings.xml"
    ''' <summary>
    ''' The lock guards only the lazy creation in Current; no other member takes it.
    ''' </summary>
    Private Shared ReadOnly _lock As New Object()
    Private Shared _instance As DgManager

    ''' <summary>
    ''' These are loaded on the first Get…DgUser call and cached from then on. Later changes to the
    ''' files on disk are not re-read.
    ''' </summary>
    Private _userDgUser As DgUser
    Private _globalDgUser As DgUser

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property Current As DgManager
        Get
            SyncLock _lock
                If _instance Is Nothing Then _instance = New DgManager()
            End SyncLock
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Im Admin-Modus werden auch die globalen Einstellungen gespeichert.
    ''' </summary>
    Public Property AdminMode As Boolean

    ''' <summary>
    ''' True, solange die Benutzereinstellungen bearbeitet werden; False bei den globalen.
    ''' </summary>
    Public ReadOnly Property ViewDefault As Boolean
        Get
            Return Not IsGlobal
        End Get
    End Property

    ''' <summary>
    ''' IsGlobal decides which DgUser SwitchUser targets; ViewDefault is simply its inverse.
    ''' </summary>
    Public Property IsGlobal As Boolean

    ''' <summary>
    ''' Die Einstellung, die der DgManagerControl gerade bearbeitet.
    ''' </summary>
    Public Property CurrentDgSetting As DgSetting

    Private ReadOnly Property UserFilePath As String
        Get
            ' Unlike GlobalFilePath, this does not create its folder here.
            Return Path.Combine(HelpFunc.LocalUserAppDataPath, FileName)
        End Get
    End Property

    Private ReadOnly Property GlobalFilePath As String
        Get
            Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Ixtelix")
            ' CreateDirectory does nothing when the folder exists. It runs on every read, so
            ' SaveUser can always open the path for writing.
            Directory.CreateDirectory(dir)
            Return Path.Combine(dir, FileName)
        End Get
    End Property

    Public Function GetGlobalDgUser() As DgUser
        ' Without a readable file, the global record is named "global" and the user record takes
        ' the Windows user name.
        If _globalDgUser Is Nothing Then _globalDgUser = LoadUser(GlobalFilePath, "global")
        Return _globalDgUser
    End Function

    Public Function GetUserDgUser() As DgUser
        If _userDgUser Is Nothing Then _userDgUser = LoadUser(UserFilePath, Environment.UserName)
        Return _userDgUser
    End Function

    ''' <summary>
    ''' Die Benutzereinstellung des DataGrids; fehlt sie, wird sie aus der globalen oder aus den
    ''' Spalten des DataGrids angelegt.
    ''' </summary>
    Public Function GetDgSetting(dg As DataGrid) As DgSetting
        ' A setting is keyed by the window type's namespace and name plus the grid's Name. A grid
        ' not yet in a window yields Nothing, which ApplyDgSetting and MenuItem_Click both
        ' tolerate.
        Dim win As Window = Window.GetWindow(dg)
        If win Is Nothing Then Return Nothing
        Dim ns As String = win.GetType().Namespace
        Dim winName As String = win.GetType().Name
        ' Unnamed grids all use "dgvEmpty", so two unnamed grids in the same window share one
        ' setting.
        Dim name As String = If(String.IsNullOrWhiteSpace(dg.Name), "dgvEmpty", dg.Name)

        Dim setting As DgSetting = GetUserDgUser().DgSettings.Find(ns, winName, name)
        If setting Is Nothing Then
            setting = New DgSetting With {.NameSpace = ns, .WindowName = winName, .Name = name}
            For i As Integer = 0 To dg.Columns.Count - 1
                ' Defaults take Index and DisplayIndex from the column position, Header text or
                ' "", and IsSelectedToHidden True for a visible column (True means shown); every
                ' column starts in tab order. For example, with three columns where the second is
                ' Collapsed, this gives (0,0,shown), (1,1,hidden), (2,2,shown).
                setting.Columns.Add(New DgColSetting With {.Index = i, .DisplayIndex = i, .Header = If(dg.Columns(i).Header, "").ToString(), .IsSelectedToHidden = dg.Columns(i).Visibility = Visibility.Visible, .IsSelectedToEditTabOrder = True})
            Next
            Dim globalSetting As DgSetting = GetGlobalDgUser().DgSettings.Find(ns, winName, name)
            ' When a global setting exists, its values overwrite the defaults column by column,
            ' matched on Index.
            If globalSetting IsNot Nothing Then UpdateDgColSettings(globalSetting.Columns, setting.Columns)
            ' Accepting here makes the new setting start unchanged. Otherwise the global values
            ' just copied would count as user edits, and RejectChanges would fall back to the
            ' plain column defaults.
            setting.AcceptChanges()
            ' The setting is added only to the in-memory list; it reaches the file on the next
            ' Save.
            GetUserDgUser().DgSettings.Add(setting)
        End If
        ' Manager is XmlIgnore'd, so it is missing on loaded settings and is set on every call.
        setting.Manager = Me
        Return setting
    End Function

    ''' <summary>
    ''' Wendet Reihenfolge und Sichtbarkeit der Einstellung auf die Spalten an.
    ''' </summary>
    Public Sub ApplyDgSetting(dg As DataGrid, setting As DgSetting)
        If dg Is Nothing OrElse setting Is Nothing Then Return
        For Each col In setting.Columns
            ' Entries whose Index is beyond the grid's columns are skipped, for example after a
            ' grid has lost columns.
            If col.Index < dg.Columns.Count Then
                dg.Columns(col.Index).Visibility = If(col.IsSelectedToHidden, Visibility.Visible, Visibility.Collapsed)
                ' An out-of-range DisplayIndex leaves the column where it is. Setting one column's
                ' DisplayIndex shifts the others, so the result depends on list order, which Move
                ' and SortByDisplayIndex keep in DisplayIndex order.
                If col.DisplayIndex >= 0 AndAlso col.DisplayIndex < dg.Columns.Count Then dg.Columns(col.Index).DisplayIndex = col.DisplayIndex
            End If
        Next
    End Sub

    ''' <summary>
    ''' Wechselt zwischen Benutzer- und globaler Einstellung desselben DataGrids.
    ''' </summary>
    Public Sub SwitchUser()
        ' The current setting is captured before toggling. IsGlobal flips even when nothing is
        ' being edited.
        Dim setting As DgSetting = CurrentDgSetting
        IsGlobal = Not IsGlobal
        If setting Is Nothing Then Return
        Dim other As DgUser = If(IsGlobal, GetGlobalDgUser(), GetUserDgUser())
        Dim target As DgSetting = other.DgSettings.Find(setting.NameSpace, setting.WindowName, setting.Name)
        ' When the other side has no entry yet, it starts as a copy of the current values and is
        ' accepted, so the copy itself is not a pending change.
        If target Is Nothing Then
            target = New DgSetting With {.NameSpace = setting.NameSpace, .WindowName = setting.WindowName, .Name = setting.Name}
            For Each col In setting.Columns
                target.Columns.Add(New DgColSetting With {.Index = col.Index, .Header = col.Header, .DisplayIndex = col.DisplayIndex, .IsSelectedToHidden = col.IsSelectedToHidden, .IsSelectedToEditTabOrder = col.IsSelectedToEditTabOrder})
            Next
            target.AcceptChanges()
            other.DgSettings.Add(target)
        End If
        target.Manager = Me
        ' Pending edits on the previous setting stay in that object. Save accepts only the setting
        ' that is current when it runs.
        CurrentDgSetting = target
    End Sub

    ''' <summary>
    ''' Übernimmt die Werte der Spalten aus source in die gleichnamigen (gleicher Index) von target.
    ''' </summary>
    Public Sub UpdateDgColSettings(source As DgColSettings, target As DgColSettings)
        If source Is Nothing OrElse target Is Nothing Then Return
        ' Target columns without a match in source keep their values, and source columns with no
        ' matching Index in target are ignored.
        For Each col In target.ToList()
            Dim src As DgColSetting = source.FirstOrDefault(Function(itm) itm.Index = col.Index)
            If src IsNot Nothing Then
                col.DisplayIndex = src.DisplayIndex
                col.IsSelectedToHidden = src.IsSelectedToHidden
                col.IsSelectedToEditTabOrder = src.IsSelectedToEditTabOrder
            End If
        Next
        ' Sorting afterwards makes list order match the copied DisplayIndex values, which
        ' ApplyDgSetting and Move rely on.
        target.SortByDisplayIndex()
    End Sub

    ''' <summary>
    ''' Speichert die Benutzereinstellungen, im Admin-Modus auch die globalen.
    ''' </summary>
    Public Sub Save()
        ' Only the current setting is accepted. Every setting of the DgUser is written with its
        ' present values, whatever its change state.
        If CurrentDgSetting IsNot Nothing Then CurrentDgSetting.AcceptChanges()
        SaveUser(GetUserDgUser(), UserFilePath)
        ' Outside AdminMode, edits to global settings stay in memory only and are lost at exit.
        If AdminMode Then SaveUser(GetGlobalDgUser(), GlobalFilePath)
    End Sub

    ''' <summary>
    ''' On any failure this shows a message and returns Nothing. The imported setting is not added
    ''' to a DgUser here, and its Manager is unset.
    ''' </summary>
    Public Function Import(fileName As String) As DgSetting
        Try
            Using reader As New StreamReader(fileName)
                Return DirectCast(New XmlSerializer(GetType(DgSetting)).Deserialize(reader), DgSetting)
            End Using
        Catch ex As Exception
            MessageBox.Show("Die Datei konnte nicht gelesen werden: " & ex.Message, "Import DataGrid Settings", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' There is no error handling here: I/O and serialization exceptions reach the caller, and an
    ''' existing file is overwritten.
    ''' </summary>
    Public Sub Export(setting As DgSetting, fileName As String)
        Using writer As New StreamWriter(fileName)
            Call New XmlSerializer(GetType(DgSetting)).Serialize(writer, setting)
        End Using
    End Sub

    Private Shared Function LoadUser(filePath As String, userName As String) As DgUser
        If File.Exists(filePath) Then
            Try
                Using reader As New StreamReader(filePath)
                    ' XmlSerializer fills properties through their setters, which snapshot and
                    ' flag changes on each DgColSetting. Accepting afterwards clears that, so
                    ' loaded values count as saved.
                    Dim user As DgUser = DirectCast(New XmlSerializer(GetType(DgUser)).Deserialize(reader), DgUser)
                    For Each setting In user.DgSettings
                        setting.AcceptChanges()
                    Next
                    Return user
                End Using
            Catch ex As InvalidOperationException
                ' Eine beschädigte Datei wird durch leere Einstellungen ersetzt.
            End Try
        End If
        Return New DgUser With {.UserName = userName}
    End Function

    Private Shared Sub SaveUser(user As DgUser, filePath As String)
        Using writer As New StreamWriter(filePath)
            Call New XmlSerializer(GetType(DgUser)).Serialize(writer, user)
        End Using
    End Sub

End Class

''' <summary>
''' Die DataGrid-Einstellungen eines Benutzers oder die globalen.
''' </summary>
Public Class DgUser
    Public Property UserName As String
    ''' <summary>
    ''' The list is created with the object, so a new DgUser and a deserialized one without entries
    ''' both have a usable list.
    ''' </summary>
    Public Property DgSettings As New DgSettings()
End Class

Public Class DgSettings
    Inherits List(Of DgSetting)

    ''' <summary>
    ''' All three keys must be equal; with duplicates, the first match wins.
    ''' </summary>
    Public Function Find([nameSpace] As String, windowName As String, name As String) As DgSetting
        Return Me.FirstOrDefault(Function(itm) itm.NameSpace = [nameSpace] AndAlso itm.WindowName = windowName AndAlso itm.Name = name)
    End Function
End Class

''' <summary>
''' Die Spalteneinstellungen eines DataGrids, bearbeitet im DgManagerControl.
''' </summary>
Public Class DgSetting
    Inherits EditableObjectExtended
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' WithEvents wires HasChangesChanged, and assigning a new collection through Columns moves the
    ''' handler to that collection.
    ''' </summary>
    Private WithEvents _columns As New DgColSettings()

    Public Property [NameSpace] As String
    Public Property WindowName As String
    Public Property Name As String

    Public Property Columns As DgColSettings
        Get
            Return _columns
        End Get
        Set(value As DgColSettings)
            _columns = value
        End Set
    End Property

    <XmlIgnore()>
    Public Property Manager As DgManager

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>True, wenn alle Spalten angezeigt werden.</summary>
    <XmlIgnore()>
    Public ReadOnly Property AllHiddenSelected As Boolean
        Get
            ' For an empty Columns list, All returns True.
            Return Columns.All(Function(col) col.IsSelectedToHidden)
        End Get
    End Property

    ''' <summary>True, wenn alle Spalten in der Tabulator-Reihenfolge sind.</summary>
    <XmlIgnore()>
    Public ReadOnly Property AllTabOrderSelected As Boolean
        Get
            Return Columns.All(Function(col) col.IsSelectedToEditTabOrder)
        End Get
    End Property

    ''' <summary>
    ''' The two All… properties are computed and never notify on their own, so whoever changes
    ''' column flags must call these to refresh bindings.
    ''' </summary>
    Public Sub UpdateAllHiddenSelected()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(AllHiddenSelected)))
    End Sub

    Public Sub UpdateAllTabOrderSelected()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(AllTabOrderSelected)))
    End Sub

    ''' <summary>
    ''' True, wenn mindestens eine Spalte angezeigt wird.
    ''' </summary>
    Public Function CheckSelHiddenitm() As Boolean
        ' For an empty Columns list, this returns False.
        Return Columns.Any(Function(col) col.IsSelectedToHidden)
    End Function

    ''' <summary>
    ''' Both the collection (membership and order) and each column are accepted before this object
    ''' clears its own flag.
    ''' </summary>
    Public Overrides Sub AcceptChanges()
        Columns.AcceptChanges()
        For Each col In Columns
            col.AcceptChanges()
        Next
        SetNoHasChanges()
    End Sub

    ''' <summary>
    ''' Columns first get their saved values back, then the list is re-sorted by the restored
    ''' DisplayIndex. The collection is then accepted, so that re-sort is not recorded as a new
    ''' change.
    ''' </summary>
    Public Overrides Sub RejectChanges()
        Columns.RejectChanges()
        For Each col In Columns
            col.RejectChanges()
        Next
        Columns.SortByDisplayIndex()
        Columns.AcceptChanges()
        SetNoHasChanges()
    End Sub

    ''' <summary>
    ''' The setting's change state mirrors its column collection's.
    ''' </summary>
    Private Sub _columns_HasChangesChanged(sender As Object, e As HasChangesEventArgs) Handles _columns.HasChangesChanged
        If e.HasChanges Then SetHasChanges() Else SetNoHasChanges()
    End Sub

End Class

Public Class DgColSettings
    Inherits EditableObjectsExtended(Of DgColSetting)

    ''' <summary>
    ''' Verschiebt die Spalte source an die Stelle von target; die Reihenfolge wird in DisplayIndex
    ''' übernommen.
    ''' </summary>
    Public Sub Move(source As DgColSetting, target As DgColSetting)
        ' The target position is taken before Remove. With A,B,C,D, moving D onto B gives index 1
        ' and then A,D,B,C; moving A onto C gives index 2 and then B,C,A,D. DisplayIndex is then
        ' renumbered 0 to 3.
        Dim newIndex As Integer = IndexOf(target)
        Remove(source)
        Insert(newIndex, source)
        For i As Integer = 0 To Count - 1
            Me(i).DisplayIndex = i
        Next
    End Sub

    Friend Sub SortByDisplayIndex()
        Dim ordered = Me.OrderBy(Function(col) col.DisplayIndex).ToList()
        ' Events are suppressed while the list is rebuilt, so bound views get a single reset from
        ' ResetBindings instead of one event per item.
        RaiseListChangedEvents = False
        ClearItems()
        For Each col In ordered
            Add(col)
        Next
        RaiseListChangedEvents = True
        ResetBindings()
    End Sub

End Class

''' <summary>
''' Einstellung einer Spalte: Position, Sichtbarkeit (IsSelectedToHidden = angezeigt) und ob sie in
''' der Tabulator-Reihenfolge ist.
''' </summary>
Public Class DgColSetting
    Inherits EditableObjectExtended
    Implements INotifyPropertyChanged

    Private _displayIndex As Integer
    ''' <summary>
    ''' A new column setting is shown and in tab order.
    ''' </summary>
    Private _isSelectedToHidden As Boolean = True
    Private _isSelectedToEditTabOrder As Boolean = True
    ''' <summary>
    ''' This holds the three values as they were at the first change since the last AcceptChanges;
    ''' it is Nothing when there is nothing to revert.
    ''' </summary>
    Private _saved As Tuple(Of Integer, Boolean, Boolean)

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property Index As Integer
    Public Property Header As String

    Public Property DisplayIndex As Integer
        Get
            Return _displayIndex
        End Get
        Set(value As Integer)
            ' An equal value returns early, with no snapshot, no event and no change flag.
            If _displayIndex = value Then Return
            Remember()
            _displayIndex = value
            Changed(NameOf(DisplayIndex))
        End Set
    End Property

    Public Property IsSelectedToHidden As Boolean
        Get
            Return _isSelectedToHidden
        End Get
        Set(value As Boolean)
            If _isSelectedToHidden = value Then Return
            Remember()
            _isSelectedToHidden = value
            Changed(NameOf(IsSelectedToHidden))
        End Set
    End Property

    Public Property IsSelectedToEditTabOrder As Boolean
        Get
            Return _isSelectedToEditTabOrder
        End Get
        Set(value As Boolean)
            If _isSelectedToEditTabOrder = value Then Return
            Remember()
            _isSelectedToEditTabOrder = value
            Changed(NameOf(IsSelectedToEditTabOrder))
        End Set
    End Property

    Public Overrides Sub AcceptChanges()
        _saved = Nothing
        MyBase.AcceptChanges()
    End Sub

    Public Overrides Sub RejectChanges()
        If _saved IsNot Nothing Then
            _displayIndex = _saved.Item1
            _isSelectedToHidden = _saved.Item2
            _isSelectedToEditTabOrder = _saved.Item3
            _saved = Nothing
            ' A Nothing property name tells bindings that every property changed. _saved is
            ' already cleared, so Changed does not set HasChanges again.
            Changed(Nothing)
        End If
        MyBase.RejectChanges()
    End Sub

    Private Sub Remember()
        ' Only the first change is captured, so several edits all revert to the state of the last
        ' AcceptChanges.
        If _saved Is Nothing Then _saved = Tuple.Create(_displayIndex, _isSelectedToHidden, _isSelectedToEditTabOrder)
    End Sub

    Private Sub Changed(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        If _saved IsNot Nothing Then SetHasChanges()
    End Sub

End Class

''' <summary>
''' Prüft, ob der Benutzer den Admin-Modus (globale Einstellungen) verwenden darf: nur als
''' Windows-Administrator.
''' </summary>
Public NotInheritable Class AdminModeHelper

    Private Sub New()
    End Sub

    Public Shared Function AdminMode() As Boolean
        ' This checks the role of the current process token; under UAC an unelevated process
        ' usually reports False even for an administrator account.
        Dim isAdmin As Boolean = New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
        ' On refusal the user is told here, and callers only get the Boolean.
        If Not isAdmin Then MessageBox.Show("Der Admin-Modus ist nur für Administratoren verfügbar.", "Admin-Modus", MessageBoxButton.OK, MessageBoxImage.Information)
        Return isAdmin
    End Function

End Class
