Imports Api
Imports Api.CrmDms
Imports Api.Disposition
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data
Imports Ixtelix.Data.Windows.Tools

Public Class TodoCreationViewModel
    Inherits Ixtelix.Windows.Controls.Core.MainViewModel
    Private _app As Api.Application
    Private _CurrentTodoNote As Todo
    Private _openedFromDashboard As Boolean
    ''' <summary>
    ''' It is set to True only for the duration of the check and save in Save, and it is reset
    ''' whether the check passes or not.
    ''' </summary>
    Friend skipMsg As Boolean = False
    Private _DispoDashboardViewModel As DispositionDashboardViewModel
    Public Sub New(app As Api.Application, Optional openedFromDashboard As Boolean = False)
        MyBase.New(app.DispositionManager.Todos)
        If app Is Nothing Then Throw New ArgumentNullException("app")
        _app = app
        _openedFromDashboard = openedFromDashboard
    End Sub

    Public ReadOnly Property OpenedFromDashboard As Boolean
        Get
            Return _openedFromDashboard
        End Get
    End Property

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
            Return _app.DispositionManager
        End Get
    End Property

    Public Property DispoDashboardViewModel As DispositionDashboardViewModel
        Get
            Return _DispoDashboardViewModel
        End Get
        Set(value As DispositionDashboardViewModel)
            _DispoDashboardViewModel = value
        End Set
    End Property

    ''' <summary>
    ''' The getter falls back to the base Current while no note is held. The setter raises a change
    ''' only for a different value. That change reassigns Current, whose CurrentChanged handler
    ''' writes back an equal value, so the round trip stops there.
    ''' </summary>
    Public Property CurrentTodoNote As Todo
        Get
            If _CurrentTodoNote Is Nothing Then
                _CurrentTodoNote = Current
            End If
            Return _CurrentTodoNote
        End Get
        Set(value As Todo)
            If Not Object.Equals(value, _CurrentTodoNote) Then
                _CurrentTodoNote = value
                OnPropertyChanged("CurrentTodoNote")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Does nothing when no dashboard view model has been linked.
    ''' </summary>
    Private Sub UpdateDispoDashBoard()
        If Not DispoDashboardViewModel Is Nothing Then
            DispoDashboardViewModel.OnPropertyChanged("SchedulableEvents")
        End If
    End Sub

    ''' <summary>
    ''' Re-raising the change makes bindings re-read the note and, through the override, reassigns
    ''' Current.
    ''' </summary>
    Friend Sub AfterRefresh()
        OnPropertyChanged("CurrentTodoNote")
    End Sub

    Private Sub ShortDispoCreationViewModel_CurrentChanged(sender As Object, e As EventArgs) Handles Me.CurrentChanged
        CurrentTodoNote = Current
    End Sub

    Public Overrides Function CreateNew() As Boolean
        Dim entities As Todos = TryCast(ItemsSource, Todos)
        If entities Is Nothing Then Return False
        'Neues Element erzeugen
        Dim entity As Todo = entities.AddNew()
        Dim def As TodoType = DispositionManager.TodoTypes.FirstOrDefault(Function(TodoTyp As TodoType) TodoTyp.IsDefault)
        Dim defPrio As NotePrio = App.CrmDmsManager.NotePrios.FirstOrDefault(Function(NotePrio As NotePrio) NotePrio.IsDefault AndAlso (NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.Note OrElse NotePrio.NoteOrCrm.GetValueOrDefault() = PriorityType.Both))
        If def IsNot Nothing Then
            entity.TodoTypeKey = def.Key
        End If
        If defPrio IsNot Nothing Then
            entity.NotePrioKey = defPrio.Key
        End If

        entity.UsedForDispo = _openedFromDashboard

        CurrentTodoNote = entity
        UpdateDispoDashBoard()
        Return True
    End Function

    ''' <summary>
    ''' The dashboard is refreshed only when the data check passes, even if saving then fails.
    ''' Listeners are notified only on success.
    ''' </summary>
    Public Overrides Function Save() As Boolean
        If CurrentTodoNote Is Nothing Then Return False

        Dim success As Boolean = False
        'Verhindern des Logeintrags einer Message in DataUIHelper.CheckData
        skipMsg = True
        If DataUIHelper.CheckData(CurrentTodoNote, "Save Todo Note", False, False) Then
            UIHelper.SetWaitCursor()
            success = CurrentTodoNote.Save(False)
            If success Then
                OnPropertyChanged("CurrentTodoNote")
            End If
            UIHelper.RemoveWaitCursor()
            UpdateDispoDashBoard()
        End If
        skipMsg = False
        Return success
    End Function

    Public Overrides Function Cancel() As Boolean
        If CurrentTodoNote Is Nothing Then Return False

        CurrentTodoNote.Cancel()
        UpdateDispoDashBoard()
        Return True
    End Function

    ''' <summary>
    ''' The dashboard is updated only when DeleteWithMsg reports that the deletion happened.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If CurrentTodoNote Is Nothing Then Return False
        If DataUIHelper.DeleteWithMsg(CurrentTodoNote, "Delete Todo Note") Then
            UpdateDispoDashBoard()
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Current is updated before the base raises the event, so listeners already see the matching
    ''' Current.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName()> Optional propertyName As String = Nothing)
        Select Case propertyName
            Case "CurrentTodoNote"
                Current = _CurrentTodoNote
        End Select
        MyBase.OnPropertyChanged(propertyName)
    End Sub
End Class
