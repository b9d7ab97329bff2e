' Persists WPF window placement and DataGrid column layouts to an XML file in the user's local app
' data folder, through one shared instance. Each entry is keyed by the window type's namespace and
' name, and column settings also by the grid's internal name. Settings load lazily on first
' access, and each write path that records state ends in Save, which rewrites the whole file. When
' a window opens, GetWindowSizeAndPosition and GetDataGridSettings restore state or create a new
' entry. SetWindowSizeAndPosition and SetDataGridSettings record the current state.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Xml
Imports System.Xml.Serialization
Imports Ixtelix.Core

''' <summary>
''' Wird verwendet um die Breite der Spalten für die Objekte zuspeichern
''' </summary>
<System.Diagnostics.CodeAnalysis.SuppressMessage("Fortify.Code.Quality", "FS.CC.withlock:SynchronizedCollectionCheck", Justification:="Is synced on writing")>
Public NotInheritable Class WinStateSaver
    Implements IDisposable
    ''' <summary>
    ''' Every Save writes this number into the file. Load deletes a file whose Version differs and
    ''' starts with empty settings, so changing it discards all stored layouts.
    ''' </summary>
    Private Const CurVersion As Integer = 2
    ''' <summary>
    ''' Guards only the creation of the shared instance. Settings, Load and Save run without it.
    ''' </summary>
    Private Shared ReadOnly _lock As New Object()

    Private Sub New()
        fp = System.IO.Path.Combine(HelpFunc.LocalUserAppDataPath, "WindowsSettings.xml")
    End Sub

    ''' <summary>
    ''' Creates the single instance under the lock on first access. Every later call returns the
    ''' same object.
    ''' </summary>
    Public Shared ReadOnly Property Current As WinStateSaver
        Get
            SyncLock _lock
                If _instance Is Nothing Then
                    _instance = New WinStateSaver()
                End If
            End SyncLock
            Return _instance
        End Get
    End Property

    Public ReadOnly Property Settings As WindowsSettings
        Get
            ' The first access triggers Load. After Delete clears the field, the next access
            ' reloads, which yields empty settings because the file is gone.
            If _windowsSettings Is Nothing Then Load()

            Return _windowsSettings
        End Get
    End Property

    ''' <summary>
    ''' Setzt die gespeicherte Grösse fals eine existiert, allfällig wird ein Eintrag erstellt
    ''' </summary>
    Public Sub GetWindowSizeAndPosition(ByVal window As Window)
        If window Is Nothing Then Return
        Dim [nameSpace] = window.[GetType]().Namespace
        Dim windowName = window.[GetType]().Name

        ' Windows are matched by type, so every instance of the same window class shares one
        ' entry.
        Dim posi = Settings.WindowPositions.Find([nameSpace], windowName)
        If posi IsNot Nothing Then
            window.Top = posi.Top
            window.Left = posi.Left
            window.Width = posi.Width
            window.Height = posi.Height

            ' A stored Minimized state is opened as Normal so that the window does not start
            ' hidden in the taskbar.
            If posi.State = WindowState.Minimized Then
                window.WindowState = WindowState.Normal
            Else
                window.WindowState = posi.State
            End If
            ' Die Screens können geändert haben, das muss im ContentRendered Event im Nachhinein ausgewertet werden.
            AddHandler window.ContentRendered, AddressOf Win_ContentRendered
        Else
            ' Kein Eintrag, also einen erstellen.
            SetWindowSizeAndPosition(window)
        End If
    End Sub

    Private Sub Win_ContentRendered(ByVal sender As Object, ByVal e As EventArgs)
        Dim win = TryCast(sender, Window)
        If win Is Nothing Then Return

        ' The screen check runs only after rendering, because the monitor setup may have changed
        ' since the position was saved. It is skipped when Width or Height is still NaN.
        If Not (Double.IsNaN(win.Width) OrElse Double.IsNaN(win.Height)) Then
            ' The stored position may lie on a monitor that no longer exists. The rendered size is
            ' passed as Short together with True.
            win.IsWindowOnAnyScreen(CShort(win.Width), CShort(win.Height), True)
        End If
        ' Detaching the handler makes the screen check run once per restore, because the handler
        ' belongs to the long-lived shared instance.
        RemoveHandler win.ContentRendered, AddressOf Win_ContentRendered
    End Sub

    ''' <summary>
    ''' Speichert die grösse und position un window
    ''' </summary>
    Public Sub SetWindowSizeAndPosition(ByVal window As Window)
        If window Is Nothing Then Return

        Dim [nameSpace] = window.[GetType]().Namespace
        Dim windowName = window.[GetType]().Name

        Dim posi = Settings.WindowPositions.Find([nameSpace], windowName)
        If posi Is Nothing Then
            posi = New WindowPosition()
            posi.NameSpace = [nameSpace]
            posi.WindowName = windowName
            Settings.WindowPositions.Add(posi)
        End If

        With posi
            ' Only the Normal state stores the size. Maximized stores just Top and Left, so Width
            ' and Height keep the last values saved in Normal state. Minimized stores nothing, and
            ' the previous State is kept.
            Select Case window.WindowState
                Case WindowState.Normal
                    .Top = window.Top
                    .Left = window.Left
                    .Width = window.Width
                    .Height = window.Height
                Case WindowState.Maximized
                    .Top = window.Top
                    .Left = window.Left
            End Select
            If window.WindowState <> WindowState.Minimized Then
                .State = window.WindowState
            End If
        End With

        ' Saves on every call, so each move or resize recorded here rewrites the whole file.
        Save()
    End Sub

    ''' <summary>
    ''' Lädt die DgSettings aus der Xml-Datei
    ''' </summary>
    ''' <returns>Es wird kein neuer Setting Eintrag erstellt</returns>
    Public Function LoadDataGridSetting(ByVal dg As DataGrid, ByVal dgNameHasPriority As Boolean, Optional ByVal oldItemsSource As System.Collections.IEnumerable = Nothing) As DataGridSetting
        If dg Is Nothing Then Return Nothing

        Dim win = Window.GetWindow(dg)
        If win Is Nothing Then Return Nothing
        Dim dgName = DgHelper.GetInternalName(dg, dgNameHasPriority, oldItemsSource)
        ' Without a non-blank internal name the grid cannot be keyed, so no setting is returned.
        If String.IsNullOrWhiteSpace(dgName) Then Return Nothing

        Dim [nameSpace] = win.[GetType]().Namespace
        Dim windowName = win.[GetType]().Name

        Dim dgSetting = Settings.DataGridSettings.Find([nameSpace], windowName, dgName)
        If dgSetting Is Nothing Then Return Nothing

        ' The Checked flags are reset on every load, before ApplySettings selects columns by that
        ' flag.
        dgSetting.Columns.ResetChecked()
        Return dgSetting
    End Function

    ''' <summary>
    ''' Lädt die DgSettings aus der Xml-Datei
    ''' </summary>
    ''' <returns>Es wird bei Bedarf ein neuer Setting Eintrag erstellt</returns>
    Public Function CreateDataGridSetting(ByVal dg As DataGrid, ByVal dgNameHasPriority As Boolean, Optional ByVal oldItemsSource As System.Collections.IEnumerable = Nothing) As DataGridSetting
        If dg Is Nothing Then Return Nothing

        Dim win = Window.GetWindow(dg)
        If win Is Nothing Then Return Nothing
        Dim dgName = DgHelper.GetInternalName(dg, dgNameHasPriority, oldItemsSource)
        If String.IsNullOrWhiteSpace(dgName) Then Return Nothing

        Dim [nameSpace] = win.[GetType]().Namespace
        Dim windowName = win.[GetType]().Name

        Dim dgSetting = Settings.DataGridSettings.Find([nameSpace], windowName, dgName)
        If dgSetting Is Nothing Then
            dgSetting = New DataGridSetting() With {
                .NameSpace = [nameSpace],
                .WindowName = windowName,
                .Name = dgName
            }
            ' The new entry is only added in memory. The caller must call Save to persist it.
            Settings.DataGridSettings.Add(dgSetting)
        End If

        Return dgSetting
    End Function


    ''' <summary>
    ''' Liest die Grösse und gegeben falls auch die Position der Spalten
    ''' </summary>
    Public Sub GetDataGridSettings(ByVal dg As DataGrid, ByVal dgNameHasPriority As Boolean, Optional ByVal oldItemsSource As System.Collections.IEnumerable = Nothing)
        If dg Is Nothing Then Return

        Dim dgSetting = LoadDataGridSetting(dg, dgNameHasPriority, oldItemsSource)
        ' When there is no entry, or the entry has no columns, the grid's current layout is
        ' recorded instead. If dgSetting was Nothing, the following ApplySettings returns at once,
        ' so on first use the grid keeps its own layout.
        If dgSetting Is Nothing OrElse dgSetting.Columns.Count = 0 Then
            ' Kein Eintrag, also einen erstellen.
            SetDataGridSettings(dg, dgNameHasPriority, oldItemsSource)
        End If
        ApplySettings(dg, dgSetting)
    End Sub

    Public Sub ApplySettings(ByVal dg As DataGrid, ByVal dgSetting As DataGridSetting)
        If dg Is Nothing Then Return
        If dg.Columns.Count = 0 Then Return
        If dgSetting Is Nothing Then Return

        ' When CheckDisplayIndex reports True, the corrected display indexes are written back
        ' immediately.
        If dgSetting.Columns.CheckDisplayIndex() Then Save()

        ' Only settings whose Checked flag is False are applied. A setting with Index 5 on a grid
        ' that now has 4 columns is skipped by the bounds check below.
        Dim checkedColls = dgSetting.Columns.Where(Function(itm) Not itm.Checked).ToList()
        If checkedColls.Count > 0 Then
            For Each itm In checkedColls ' nicht alle gecheckt im xml gespeichert
                If itm.Index < dg.Columns.Count Then
                    Dim col = dg.Columns(itm.Index)
                    ' Only the width is applied here. DisplayIndex and IsHidden are stored but not
                    ' set on the column.
                    ApplyColSettings(col, itm)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Speichert die grösse und allenfals auch die position der DatagridColumns
    ''' </summary>
    Public Sub SetDataGridSettings(ByVal dg As DataGrid, ByVal dgNameHasPriority As Boolean, Optional ByVal oldItemsSource As System.Collections.IEnumerable = Nothing)
        If dg Is Nothing Then Return

        Dim dgSetting = LoadDataGridSetting(dg, dgNameHasPriority, oldItemsSource)
        If dgSetting Is Nothing Then
            ' An empty grid with no stored entry produces nothing to save.
            If dg.Columns.Count = 0 Then
                Return ' speichern nicht notwendig
            Else
                dgSetting = CreateDataGridSetting(dg, dgNameHasPriority, oldItemsSource)
            End If
        End If
        If dgSetting Is Nothing Then Return

        If dg.Columns.Count > 0 Then
            ' Display indexes are reset first and then reassigned from each live column, so stale
            ' ordering does not survive.
            dgSetting.Columns.ResetDisplayIndex()
            For i As Integer = 0 To dg.Columns.Count - 1
                Dim col = dg.Columns(i)

                ' Lookup is by position only, with no name.
                Dim colSetting = dgSetting.Columns.Find(i, Nothing)
                If colSetting Is Nothing Then
                    colSetting = New DataGridColumnSetting()
                    dgSetting.Columns.Add(colSetting)
                    dgSetting.Columns.SetIndex(colSetting, i)
                End If
                ReadColSettings(col, colSetting, i, Nothing)
                dgSetting.Columns.SetDisplayIndex(colSetting, col.DisplayIndex)
            Next

            ' Trims the stored columns against the current column count, so the setting follows
            ' the grid's present shape.
            dgSetting.Columns.RemoveToManyCols(dg.Columns.Count)
        End If
        ' The display index check runs even when the grid has no columns, before the file is
        ' written.
        dgSetting.Columns.CheckDisplayIndex()
        Save()
    End Sub

    ''' <summary>
    ''' Captures the column width as its four DataGridLength parts, so ApplyColSettings can rebuild
    ''' an identical length. DisplayIndex is copied only while it is still -1, which is the case for
    ''' a fresh setting. IsHidden is True for both Hidden and Collapsed.
    ''' </summary>
    Friend Sub ReadColSettings(ByVal col As DataGridColumn, ByVal colSetting As DataGridColumnSetting, ByVal index As Integer, ByVal name As String)
        With colSetting
            .Index = index
            If Not String.IsNullOrWhiteSpace(name) Then
                .Name = name
            End If
            If .DisplayIndex = -1 Then
                .DisplayIndex = col.DisplayIndex
            End If
            .Value = col.Width.Value
            .UnitType = col.Width.UnitType
            .DesiredValue = col.Width.DesiredValue
            .DisplayValue = col.Width.DisplayValue
            .IsHidden = (col.Visibility <> Visibility.Visible)
        End With
        ' EndEdit is called after all fields are set.
        colSetting.EndEdit()
    End Sub

    Friend Sub ApplyColSettings(ByVal col As DataGridColumn, ByVal colSetting As DataGridColumnSetting)
        If col Is Nothing Then Throw New ArgumentNullException("col")
        If colSetting Is Nothing Then Throw New ArgumentNullException("colSetting")

        With col
            ' die Spaltenbreite darf nur geändert werden, wenn sich die geändert haben könnte.
            If colSetting.Value > 0 Then
                .Width = New DataGridLength(colSetting.Value, colSetting.UnitType, colSetting.DesiredValue, colSetting.DisplayValue)
            End If
        End With
    End Sub


    ''' <summary>
    ''' There are three outcomes. A missing file yields empty settings. A version mismatch or any
    ''' read or deserialize error deletes the file and yields empty settings. Otherwise the
    ''' deserialized object is kept.
    ''' </summary>
    Public Sub Load()
        If File.Exists(fp) Then
            Try
                Using reader = New XmlTextReader(fp)
                    Dim serializer = New XmlSerializer(GetType(WindowsSettings))
                    _windowsSettings = DirectCast(serializer.Deserialize(reader), WindowsSettings)
                End Using

                If IsOldVersion() Then
                    Delete()
                    _windowsSettings = New WindowsSettings()
                End If
            Catch ex As Exception
                Delete()
                _windowsSettings = New WindowsSettings()
            End Try
            Return
        End If

        _windowsSettings = New WindowsSettings()
    End Sub

    Public Sub Save()
        ' The file is fully overwritten on every save. The field is used directly, so nothing is
        ' written when the settings have not been loaded.
        If _windowsSettings Is Nothing Then Return
        ' XmlWriter.Create truncates the existing file. The version, the DataGridSettings changes
        ' and the default sort are applied to the in-memory object before it is serialized.
        Using writer = XmlWriter.Create(fp, GetXmlWriterSettings())
            _windowsSettings.Version = CurVersion

            Dim serializer = New XmlSerializer(GetType(WindowsSettings))
            _windowsSettings.DataGridSettings.AcceptChanges()
            _windowsSettings.SetDefaultSort()

            serializer.Serialize(writer, _windowsSettings)
        End Using
    End Sub

    ''' <summary>
    ''' The field is cleared only when a file existed. Load reassigns the field right after each
    ''' Delete.
    ''' </summary>
    Public Sub Delete()
        If File.Exists(fp) Then
            File.Delete(fp)
            _windowsSettings = Nothing
        End If
    End Sub

    Private Function IsOldVersion() As Boolean
        ' Returns False when nothing is loaded or the stored version equals CurVersion. Example: a
        ' file with Version 1 returns True, so it is discarded.
        If _windowsSettings Is Nothing OrElse CurVersion.Equals(_windowsSettings.Version) Then Return False

        Return True
    End Function

    Private Shared Function GetXmlWriterSettings() As XmlWriterSettings
        ' Indents with two spaces and writes UTF-8 with an XML declaration.
        Return New XmlWriterSettings With {.Indent = True, .IndentChars = "  ", .OmitXmlDeclaration = False, .NewLineHandling = NewLineHandling.None, .Encoding = System.Text.Encoding.UTF8}
    End Function

    Private Shared _instance As WinStateSaver
    Private ReadOnly fp As String
    Private _windowsSettings As WindowsSettings

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

    ''' <summary>
    ''' Disposing saves once. The flag is set even when disposing is False, and the other members do
    ''' not check it, so the instance stays usable afterwards.
    ''' </summary>
    Protected Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Save()
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub

#End Region
End Class
