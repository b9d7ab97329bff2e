' View model for bulk deletion of weighing data selected by area code, waste type code and a date
' range. The period commands move both dates by the range's own length. The delete command is
' enabled only when both dates and both codes are set. It asks for confirmation in a warning
' dialog, then loads the matching records through the balance manager and deletes them all.
' Property setters raise PropertyChanged only on a real change, so bound controls and command
' states stay in step.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports Api.Address
Imports Api.Balance
Imports Api.Balance.Import
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api
Imports UI.Common

''' <summary>
''' Viewmodel zum Löschen von Wägedaten.
''' </summary>
Public Class WasteDataBulkDeleteViewModel
    Implements INotifyPropertyChanged


    Private ReadOnly _app As Api.Application

    ''' <summary>
    ''' The application object is required because both manager properties read from it on each
    ''' access.
    ''' </summary>
    Public Sub New(app As Api.Application)

        If app Is Nothing Then Throw New ArgumentNullException("app")

        _app = app

    End Sub

    ''' <summary>
    ''' BalanceManager
    ''' </summary>
    Public ReadOnly Property BalanceManager As BalanceManager
        Get
            Return _app.BalanceManager
        End Get
    End Property
    ''' <summary>
    ''' AdressManager
    ''' </summary>
    Public ReadOnly Property AddressManager As AddressManager
        Get
            Return _app.AddressManager
        End Get
    End Property

    ''' <summary>
    ''' Object.Equals compares the nullable dates by value, so assigning the same date again raises
    ''' no notification.
    ''' </summary>
    Public Property DateFrom As Date?
        Get
            Return _DateFrom
        End Get
        Set(value As Date?)
            If Not Object.Equals(_DateFrom, value) Then
                _DateFrom = value
                OnPropertyChanged(NameOf(DateFrom))
            End If
        End Set
    End Property

    Public Property DateTo As Date?
        Get
            Return _DateTo
        End Get
        Set(value As Date?)
            If Not Object.Equals(_DateTo, value) Then
                _DateTo = value
                OnPropertyChanged(NameOf(DateTo))
            End If
        End Set
    End Property

    Public Property SelWasteTypeCode As String
        Get
            Return _SelWasteTypeCode
        End Get
        Set(value As String)
            If Not Object.Equals(_SelWasteTypeCode, value) Then
                _SelWasteTypeCode = value
                OnPropertyChanged(NameOf(SelWasteTypeCode))
            End If
        End Set
    End Property

    Public Property SelAreaCode As String
        Get
            Return _SelAreaCode
        End Get
        Set(value As String)
            If Not Object.Equals(_SelAreaCode, value) Then
                _SelAreaCode = value
                OnPropertyChanged(NameOf(SelAreaCode))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the row filter used by DeleteWasteDatas. A Nothing code is treated as an empty
    ''' string, and single quotes are doubled, so a'b becomes a''b inside the quoted literal. Dates
    ''' use the invariant format. The upper bound is the day after toDate, exclusive, so every
    ''' record on toDate itself is included whatever its time of day. A toDate of day 5 gives a
    ''' limit of day 6 at midnight.
    ''' </summary>
    Private Function GetFilterExpression(areaCode As String, wasteTypeCode As String, fromDate As Date, toDate As Date) As String

        Dim safeWasteTypeCode = If(wasteTypeCode, String.Empty).Replace("'", "''")
        Dim safeAreaCode = If(areaCode, String.Empty).Replace("'", "''")

        Return $"([WasteTypeKey] = '{safeWasteTypeCode}') AND ([AreaCode] = '{safeAreaCode}') AND ([Date] >= '{fromDate.ToString(Globalization.DateTimeFormatInfo.InvariantInfo)}') AND ([Date] < '{toDate.AddDays(1).ToString(Globalization.DateTimeFormatInfo.InvariantInfo)}')"
    End Function

#Region "Commands"
    ''' <summary>
    ''' Zeitraum vorwärts
    ''' </summary>
    <DisplayName("Pfeil Nächster")>
    Public ReadOnly Property GoNextPeriodCommand As ICommand
        Get
            ' The command is created on first access and cached in a field, so every binding gets
            ' the same instance.
            If _GoNextPeriod Is Nothing Then
                _GoNextPeriod = New UMRelayCommand(Me.GetType().Name,
                                                   Sub() GoNextPeriod(),
                                                   Function()
                                                       ' Moving the period needs both ends of the range,
                                                       ' and the same check is repeated in GoNextPeriod.
                                                       If Not DateFrom.HasValue Then Return False
                                                       If Not DateTo.HasValue Then Return False
                                                       Return True
                                                   End Function,
                                                   "GoNextPeriodCommand")
            End If
            Return _GoNextPeriod
        End Get
    End Property

    Private Sub GoNextPeriod()
        Dim days As Integer

        If DateFrom.HasValue Then
            If DateTo.HasValue Then
                ' The shift equals the number of days in the range, both ends included. A range
                ' from day 3 to day 5 gives 3 days and becomes day 6 to day 8. Math.Abs keeps the
                ' shift forward even when DateTo is earlier than DateFrom.
                days = Math.Abs((DateTo.Value.Date - DateFrom.Value.Date).Days) + 1
                ' Setting DateFrom first raises its change notification while DateTo still holds
                ' the old value.
                DateFrom = DateFrom.Value.AddDays(days)
                DateTo = DateTo.Value.AddDays(days)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Zeitraum rückwärts.
    ''' </summary>
    <DisplayName("Pfeil Zurück")>
    Public ReadOnly Property GoBackPeriodCommand As ICommand
        Get
            If _GoBackPeriod Is Nothing Then
                _GoBackPeriod = New UMRelayCommand(Me.GetType().Name,
                                                   Sub() GoBackPeriod(),
                                                   Function()
                                                       If Not DateFrom.HasValue Then Return False
                                                       If Not DateTo.HasValue Then Return False
                                                       Return True
                                                   End Function,
                                                   "GoBackPeriodCommand")
            End If
            Return _GoBackPeriod
        End Get
    End Property

    Private Sub GoBackPeriod()
        Dim days As Integer

        If DateFrom.HasValue Then
            If DateTo.HasValue Then
                ' Same range length as GoNextPeriod, applied backwards. Day 6 to day 8 moves back
                ' 3 days to day 3 to day 5.
                days = Math.Abs((DateTo.Value.Date - DateFrom.Value.Date).Days) + 1
                DateFrom = DateFrom.Value.AddDays(-days)
                DateTo = DateTo.Value.AddDays(-days)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Schliesst das Fenster.
    ''' </summary>
    Public ReadOnly Property CloseCommand As ICommand
        Get
            If _Close Is Nothing Then
                ' The parameter is expected to be the window. CanExecute is false when it is
                ' Nothing, and TryCast makes a parameter that is not a Window do nothing.
                _Close = New UMRelayCommand(Of Object)(Me.GetType().Name, Sub(win As Object) Close(TryCast(win, System.Windows.Window)), Function(win As Object) If(win Is Nothing, False, True), "CloseCommand")
            End If

            Return _Close
        End Get
    End Property

    Private Sub Close(win As System.Windows.Window)
        If win IsNot Nothing Then win.Close()
    End Sub
    ''' <summary>
    ''' Löscht die angegebenen Wägedaten.
    ''' </summary>
    Public ReadOnly Property DeleteWasteDatasCommand As ICommand
        Get
            If _DeleteWasteDatasCommand Is Nothing Then
                _DeleteWasteDatasCommand = New UMRelayCommand(Me.GetType().Name,
                                                              Sub() DeleteWasteDatas(),
                                                              Function()
                                                                  ' Deletion requires a complete filter: both dates
                                                                  ' and a non-blank area code and waste type code.
                                                                  If Not DateFrom.HasValue Then Return False
                                                                  If Not DateTo.HasValue Then Return False

                                                                  If String.IsNullOrWhiteSpace(Me.SelAreaCode) Then Return False
                                                                  If String.IsNullOrWhiteSpace(Me.SelWasteTypeCode) Then Return False
                                                                  Return True

                                                              End Function,
                                                              "DeleteWasteDatasCommand")
            End If

            Return _DeleteWasteDatasCommand
        End Get
    End Property

    Private Sub DeleteWasteDatas()

        ' Only an explicit True from the warning dialog continues. Its delete button sets that
        ' value, while cancel sets False.
        Dim win = New WasteDataBulkDeleteWarningWindow
        If win.ShowDialog = True Then


            Dim wasteLst = New WasteDatas(BalanceManager, True)

            ' GetValueOrDefault gets real dates here because the command's can-execute check
            ' requires both dates to be set. The records are sorted newest first by date, then
            ' time.
            wasteLst.Select(GetFilterExpression(Me.SelAreaCode, Me.SelWasteTypeCode, Me.DateFrom.GetValueOrDefault, Me.DateTo.GetValueOrDefault), "[Date] DESC, [Time] DESC")

            ' The success message is shown only when DeleteAll returns True. Otherwise the method
            ' ends without any message.
            If wasteLst.DeleteAll Then

                MessageBox.Show("Daten erfolgreich gelöscht.", "Wägendaten löschen", MessageBoxButton.OK, MessageBoxImage.Information)

            End If

        End If

    End Sub

#End Region
#Region "Member Fields"

    ''' <summary>
    ''' Both dates start as today, so the initial range is one day and the period commands are
    ''' enabled at once.
    ''' </summary>
    Private _DateFrom As Date? = Date.Today
    Private _DateTo As Date? = Date.Today
    Private _SelWasteTypeCode As String
    Private _SelAreaCode As String
    Private _DeleteWasteDatasCommand As ICommand
    Private _Close As ICommand
    Private _GoNextPeriod As ICommand
    Private _GoBackPeriod As ICommand

#End Region

#Region "Implements INotifyPropertyChanged"

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable, so derived view models can react to or extend change notification for any
    ''' property.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

End Class
