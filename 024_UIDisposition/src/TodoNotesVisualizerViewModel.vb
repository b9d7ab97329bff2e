Imports System.ComponentModel
Imports System.Windows.Input
Imports Api
Imports Api.CrmDms
Imports Api.Disposition
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools

''' <summary>
''' View model of the to-do panel. It shows either every to-do or the last search hits, and the
''' visibility is kept in the user settings.
''' </summary>
Public Class TodoNotesVisualizerViewModel
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Set once by the constructor and never null afterwards, because a null argument is rejected
    ''' there.
    ''' </summary>
    Private _app As Api.Application
    Private _notesSearchText As String
    Private _SearchSelectedNote As Todo
    Private _showTodoNotes As Boolean
    Private _isSearching As Boolean
    Private _SearchList As New List(Of Todo)
    ''' <summary>
    ''' Each command field is created on its first read by its property and kept for the life of the
    ''' view model.
    ''' </summary>
    Private _SearchNotesCommand As ICommand
    Private _CreateNoteCommand As ICommand
    Private _DeleteNoteCommand As ICommand
    Private _ToggleTodoNotesCommand As ICommand

    Public Sub New(app As Api.Application)
        If app Is Nothing Then Throw New System.ArgumentNullException("app")
        _app = app
        ' Assigning through the property means that a value other than False raises ShowTodoNotes,
        ' which writes it back and saves the settings.
        ShowTodoNotes = My.Settings.LastShowTodoNotes
    End Sub

    ''' <summary>
    ''' Gets a reference to the main application object
    ''' </summary>
    Public ReadOnly Property App As Api.Application
        Get
            Return _app
        End Get
    End Property

    ''' <summary>
    ''' Gets a reference to the Dispo manager of the application
    ''' </summary>
    Public ReadOnly Property DispositionManager As DispositionManager
        Get
            ' Read through App on every call rather than cached, so it always reflects the
            ' application's current manager.
            Return App.DispositionManager
        End Get
    End Property


    Private ReadOnly Property SearchList As List(Of Todo)
        Get
            Return _SearchList
        End Get
    End Property

    ''' <summary>
    ''' The source switches between the search hits and the manager's full to-do list. Only a change
    ''' of IsSearching raises a notification for this property, in OnPropertyChanged.
    ''' </summary>
    Public ReadOnly Property TodoNotes As IEnumerable
        Get
            If IsSearching Then
                Return SearchList
            Else
                Return DispositionManager.Todos
            End If
        End Get
    End Property

    ''' <summary>
    ''' Only SearchNotes, a blank search text or a deletion changes this.
    ''' </summary>
    Private Property IsSearching As Boolean
        Get
            Return _isSearching
        End Get
        Set(value As Boolean)
            If Not Object.Equals(_isSearching, value) Then
                _isSearching = value
                OnPropertyChanged("IsSearching")
            End If
        End Set
    End Property

    Public Property ShowTodoNotes As Boolean
        Get
            Return _showTodoNotes
        End Get
        Set(value As Boolean)
            ' The guard keeps the settings from being written and saved when the value does not
            ' change.
            If _showTodoNotes <> value Then
                _showTodoNotes = value
                OnPropertyChanged("ShowTodoNotes")
            End If
        End Set
    End Property

    Public Property NotesSearchText As String
        Get
            Return _notesSearchText
        End Get
        Set(value As String)
            ' Typing does not rerun the search. Until SearchNotesCommand runs again, the old hits
            ' stay shown, unless the text becomes blank, which ends searching.
            If Not Object.Equals(_notesSearchText, value) Then
                _notesSearchText = value
                OnPropertyChanged("NotesSearchText")
            End If
        End Set
    End Property

    Public Property SearchSelectedNote As Todo
        Get
            Return _SearchSelectedNote
        End Get
        Set(value As Todo)
            ' DeleteNoteCommand's can-execute check reads this, so a null value here disables
            ' deletion.
            If Not Object.Equals(_SearchSelectedNote, value) Then
                _SearchSelectedNote = value
                OnPropertyChanged("SearchSelectedNote")
            End If
        End Set
    End Property

    Friend Sub OnTodoNoteDoubleClick()
        If SearchSelectedNote IsNot Nothing Then
            Dim Vm As TodoCreationWindow = TryCast(App.WinService.OpenWindow("TodoCreationWindow", Nothing, 0), TodoCreationWindow)
            If Vm IsNot Nothing Then
                Vm.todoMainControl.Current = SearchSelectedNote
            End If
        End If
    End Sub

#Region " Search Command "
    Public ReadOnly Property SearchNotesCommand() As ICommand
        Get
            If _SearchNotesCommand Is Nothing Then
                ' The command can run only with non-blank text. Clearing the text ends searching
                ' in OnPropertyChanged.
                _SearchNotesCommand = New UMRelayCommand(Me.[GetType]().Name, Sub() SearchNotes(), Function() If(String.IsNullOrWhiteSpace(NotesSearchText), False, True), "SearchNotesCommand")
            End If
            Return _SearchNotesCommand
        End Get
    End Property

    ''' <summary>
    ''' A note matches when its text, its comment or the short-date form of ValidFrom or ValidTo
    ''' contains the search text, ignoring case in the current culture. ElseIf adds each note at
    ''' most once. An empty date compares as DateTime.MinValue, which is "1/1/0001" in en-US, so
    ''' searching "0001" also finds notes without dates.
    ''' </summary>
    Private Sub SearchNotes()
        IsSearching = False
        SearchList.Clear()

        ' Null entries in the manager's list are skipped.
        For Each tdo As Todo In DispositionManager.Todos
            If tdo IsNot Nothing Then
                ' The fields are tried in the order text, ValidFrom, ValidTo, comment. For
                ' example, a note whose comment contains "Oil" is found by the search "oil" at the
                ' fourth test, while one whose text matches stops at the first.
                If tdo.TodoText.IndexOf(NotesSearchText, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    SearchList.Add(tdo)
                ElseIf tdo.ValidFrom.GetValueOrDefault().ToShortDateString().IndexOf(NotesSearchText, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    SearchList.Add(tdo)
                ElseIf tdo.ValidTo.GetValueOrDefault().ToShortDateString().IndexOf(NotesSearchText, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    SearchList.Add(tdo)
                ElseIf tdo.TodoComment.IndexOf(NotesSearchText, System.StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    SearchList.Add(tdo)
                End If
            End If
        Next

        IsSearching = True
    End Sub
#End Region

#Region " Create Note Command "
    Public ReadOnly Property CreateNoteCommand() As ICommand
        Get
            If _CreateNoteCommand Is Nothing Then
                ' New notes are blocked while any to-do has unsaved changes, including a note just
                ' added here and not saved yet.
                _CreateNoteCommand = New UMRelayCommand(Me.[GetType]().Name, Sub() CreateNote(), Function() If(DispositionManager Is Nothing, False, If(DispositionManager.Todos.FirstOrDefault(Function(itm) itm.HasChanges) IsNot Nothing, False, True)), "CreateNoteCommand")
            End If
            Return _CreateNoteCommand
        End Get
    End Property

    Private Sub CreateNote()
        ' The new note is added to the manager's list before the window is opened.
        Dim Note As Todo = DispositionManager.Todos.AddNew
        Dim Vm As TodoCreationWindow = TryCast(App.WinService.OpenWindow("TodoCreationWindow", Nothing, 0), TodoCreationWindow)
        If Vm IsNot Nothing Then
            Dim def As TodoType = DispositionManager.TodoTypes.FirstOrDefault(Function(TodoTyp As TodoType) TodoTyp.IsDefault)
            ' A priority qualifies only if it is the default and applies to notes or to both
            ' kinds. A missing NoteOrCrm is read as PriorityType's zero value.
            Dim defPrio As NotePrio = App.CrmDmsManager.NotePrios.FirstOrDefault(Function(NotePrio As NotePrio) NotePrio.IsDefault AndAlso (NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.Note OrElse NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.Both))
            If def IsNot Nothing Then
                Note.TodoTypeKey = def.Key
            End If
            If defPrio IsNot Nothing Then
                Note.NotePrioKey = defPrio.Key
            End If
            ' The window's view model receives the prepared note for editing.
            TryCast(Vm.DataContext, TodoCreationViewModel).CurrentTodoNote = Note
        End If
    End Sub
#End Region

#Region " Delete Note Command "
    Public ReadOnly Property DeleteNoteCommand() As ICommand
        Get
            If _DeleteNoteCommand Is Nothing Then
                ' Deletion is offered only while a note is selected.
                _DeleteNoteCommand = New UMRelayCommand(Me.[GetType]().Name, Sub() DeleteNote(), Function() If(SearchSelectedNote Is Nothing, False, True), "DeleteNoteCommand")
            End If
            Return _DeleteNoteCommand
        End Get
    End Property

    Private Sub DeleteNote()
        If SearchSelectedNote IsNot Nothing Then
            ' Selection and search are updated only when DeleteWithMsg returns True. The string is
            ' the caption passed to that helper.
            If DataUIHelper.DeleteWithMsg(SearchSelectedNote, "Delete Todo Note") Then
                ' Clearing the selection also disables DeleteNoteCommand until another note is
                ' chosen.
                SearchSelectedNote = Nothing
                If IsSearching Then
                    IsSearching = False
                    SearchNotes()
                End If
            End If
        End If
    End Sub
#End Region

#Region " Toggle Command "
    Public ReadOnly Property ToggleTodoNotesCommand() As ICommand
        Get
            If _ToggleTodoNotesCommand Is Nothing Then
                ' Toggling is always allowed.
                _ToggleTodoNotesCommand = New UMRelayCommand(Me.[GetType]().Name, Sub() ToggleTodoNotes(), Function() True, "ToggleTodoNotesCommand")
            End If
            Return _ToggleTodoNotesCommand
        End Get
    End Property

    Private Sub ToggleTodoNotes()
        ' The setter of ShowTodoNotes saves the new state to the user settings.
        ShowTodoNotes = Not ShowTodoNotes
    End Sub
#End Region

#Region " INotifyPropertyChanged "
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Overridable Overloads Sub OnPropertyChanged(propertyName As String)
        Select Case propertyName
            Case "NotesSearchText"
                If String.IsNullOrWhiteSpace(NotesSearchText) Then
                    IsSearching = False
                End If
            Case "IsSearching"
                If Not IsSearching Then
                    SearchList.Clear()
                End If
                OnPropertyChanged("TodoNotes")
            Case "ShowTodoNotes"
                ' Each change is written to the user settings and saved at once, and the
                ' constructor restores it on the next start.
                My.Settings.LastShowTodoNotes = ShowTodoNotes
                My.Settings.Save()
        End Select
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
