Imports System.Windows.Input
Imports Api.Balance
Imports Api.AppSettings
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Api.Parts
Imports UI.Common
Imports UI.Parts

''' <summary>
''' ViewModel zur Steuerung der Wägedatenübersicht
''' </summary>
Public Class WasteDataViewModel
    Inherits ViewModelBase

#Region "Member Fields"
    Private ReadOnly appSettingsMngr As AppSettingsManager
    Private displayUnreadFirst As Boolean
    Private numberOfLastDays As Integer

#End Region

#Region "Constructor, Destructor and Factory"

    Public Sub New(balanceManager As BalanceManager)

        ' A Nothing manager throws before any field is set.
        If balanceManager Is Nothing Then Throw New ArgumentNullException

        _BalanceManager = balanceManager
        appSettingsMngr = BalanceManager.Application.AppSettingsManager

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' BalanceManager
    ''' </summary>
    Public ReadOnly Property BalanceManager As BalanceManager
        Get
            Return _BalanceManager
        End Get
    End Property
    ''' <summary>
    ''' Auflistung der Wägedaten die zu Anzeige kommen sollen.
    ''' </summary>
    Public ReadOnly Property FilteredWasteDatas As WasteDatas
        Get
            ' The first read loads the default view, either unread data or the last days, never
            ' the full list.
            If _FilteredWasteDatas Is Nothing Then
                Init( False)
            End If

            Return _FilteredWasteDatas
        End Get
    End Property
    ''' <summary>
    ''' Infotext, welche Daten in der Liste angezeigt werden.
    ''' </summary>
    Public ReadOnly Property InfoText As String
        Get
            Return _InfoText
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Acts only when the current list came from the unread filter. Change events are off during
    ''' the loop so the view is not refreshed once per record.
    ''' </summary>
    Public Sub SetDatasReaded()

        If _UnReadDataFound Then

            UIHelper.SetWaitCursor()
            FilteredWasteDatas.RaiseChangeEvents = False
            FilteredWasteDatas.RaiseListChangedEvents = False

            Dim count As Integer

            For Each wasteData As WasteData In FilteredWasteDatas
                wasteData.RaiseChangeEvents = False
                wasteData.ReadStatus = True
                wasteData.RaiseChangeEvents = True

                count += 1

                ' Saves in batches of 80 and once more after the loop for the rest. For example,
                ' 200 records are saved at 80, at 160 and at the end.
                If count Mod 80 = 0 Then
                    FilteredWasteDatas.Save(False)
                End If
            Next

            FilteredWasteDatas.Save(False)
            FilteredWasteDatas.RaiseChangeEvents = True
            FilteredWasteDatas.RaiseListChangedEvents = True
            UIHelper.RemoveWaitCursor()

        End If

    End Sub

    Private Sub InitSettings()
        displayUnreadFirst = AppSettingsHelper.GetDisplayUnreadDataFirstWasteData(appSettingsMngr)
        numberOfLastDays = AppSettingsHelper.GetNumberOfLastDaysWasteData(appSettingsMngr)
    End Sub

    Private Sub Init(showAll As Boolean)

        ' Settings are read again on every load, so changed settings apply at the next load.
        InitSettings()

        OnPropertyChanging(NameOf(FilteredWasteDatas))
        UIServices.SetBusyState()

        ' Reset first, so only a non-empty unread query can enable SetDatasReaded and the unread
        ' info text.
        _UnReadDataFound = False

        If showAll Then
            _FilteredWasteDatas = New WasteDatas(BalanceManager, True)
            _FilteredWasteDatas.Select(GetFilterWithoutDel(), "[Date] DESC, [Time] DESC")
        Else

            If displayUnreadFirst Then

                _FilteredWasteDatas = New WasteDatas(BalanceManager, True)
                _FilteredWasteDatas.Select(GetFilterUnreadData(), "[Date] DESC, [Time] DESC")
                _UnReadDataFound = _FilteredWasteDatas.Count <> 0
            End If

            ' When the unread query returns no rows, this falls back to the last-days filter.
            If _FilteredWasteDatas Is Nothing OrElse _FilteredWasteDatas.Count = 0 Then
                _FilteredWasteDatas = New WasteDatas(BalanceManager, True)
                _FilteredWasteDatas.Select(GetFilterNumberOfLastDays(), "[Date] DESC, [Time] DESC")
            End If

        End If

        OnPropertyChanged(NameOf(FilteredWasteDatas))

        OnPropertyChanging(NameOf(InfoText))

        ' The unread text takes priority, then the last-days text, and the full-list text covers
        ' the remaining cases.
        If _UnReadDataFound Then
            _InfoText = $"Es werden nur Ungelesene Wägedaten angezeigt."
        ElseIf Not showAll AndAlso numberOfLastDays > 0 Then
            _InfoText = $"Es werden nur Wägedaten der letzten {numberOfLastDays} Tagen angezeigt."
        Else
            _InfoText = $"Es werden sämtliche Wägedaten angezeigt."
        End If

        OnPropertyChanged(NameOf(InfoText))

    End Sub

    Private Shared Function GetFilterUnreadData() As String
        Return "[ReadStatus] = 0"
    End Function

    Private Shared Function GetFilterWithoutDel() As String
        Return "[Deleted] = 0"
    End Function

    Private Function GetFilterNumberOfLastDays() As String

        If numberOfLastDays > 0 Then
            ' The cutoff is today minus N days at midnight, written with the invariant culture.
            ' With N = 7 every record dated from seven days ago up to today is shown.
            Return "[Deleted] = 0 AND [Date] >= '" & DateAdd(DateInterval.Day, -numberOfLastDays, Date.Today).ToString(Globalization.DateTimeFormatInfo.InvariantInfo) & "'"
        Else
            ' Zero or a negative number of days means no date limit, and only deleted records are
            ' excluded.
            Return GetFilterWithoutDel()
        End If

    End Function

    Protected Overrides Sub OnDispose()

        ' Set to Nothing after disposal, so a second dispose is skipped.
        If _FilteredWasteDatas IsNot Nothing Then
            _FilteredWasteDatas.Dispose()
            _FilteredWasteDatas = Nothing
        End If

        MyBase.OnDispose()
    End Sub

    Friend Sub OpenObjWin(selitm As Object)

        Dim wd = TryCast(selitm, WasteData)

        Dim objitms = New ObjectItemsViewModel(BalanceManager.Application) With {.Current = wd.ObjectItem}
        Common.WindowsManager.OpenWindow(Of ObjectItemsWindow)(objitms, False, "", Nothing, Nothing)


    End Sub

#End Region

#Region "Commands"

    Public ReadOnly Property ShowAllCommand As ICommand
        Get
            If _ShowAll Is Nothing Then
                _ShowAll = New UMRelayCommand(Me.GetType.Name, Sub() ShowAll(), Function() True, "ShowAllCommand")
            End If
            Return _ShowAll
        End Get
    End Property
    Private Sub ShowAll()
        Init( True)
    End Sub

#End Region

#Region "Member Fields"
    Private _BalanceManager As BalanceManager
    Private _ShowAll As ICommand
    Private _FilteredWasteDatas As WasteDatas
    Private _InfoText As String
    Private _UnReadDataFound As Boolean
#End Region

End Class
