' Loads protocol records, filtered by type code and date range, into a list that binds to a
' window, and reloads it whenever a filter property changes. The list is built on first read of
' Protocols. After that, the OnPropertyChanged override drives all reloads and also copies the
' selected protocol's key into a report-server variable. Commands for details, delete, print and
' close are each created once on first access. All of them except close are enabled only while a
' protocol is selected.
Imports System.Text
Imports System.Windows
Imports Api.TechnicalData
Imports Ixtelix.UserManagement.Api
Imports Ixtelix.ReportServer.Api
Imports Ixtelix.Data
Imports Api.Common
Imports UI.Common
Imports UI.Common.SharedResources
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Public Class ProtocolViewModel

    Inherits ViewModelBase

    ''' <summary>
    ''' Each date assignment goes through its setter, so the override reloads the list. If today is
    ''' day D, the final filter runs from midnight of D-30 up to, but not including, midnight of
    ''' D+1. That covers 31 calendar days.
    ''' </summary>
    Public Sub New(ByVal techDataManager As TechnicalDataManager)
        If techDataManager Is Nothing Then
            Throw New ArgumentNullException("techDataManager")
        End If

        _TechDataMngr = techDataManager

        Me.DateTo = Date.Today
        Me.DateFrom = Me.DateTo.Value.AddDays(-30)

    End Sub

    Public ReadOnly Property TechDataMngr As TechnicalDataManager
        Get
            Return _TechDataMngr
        End Get
    End Property
    Dim _TechDataMngr As TechnicalDataManager

    Public Property ProtocolTypeCode As Integer
        Get
            Return _ProtocolTypeCode
        End Get
        Set(ByVal value As Integer)
            ' Values are compared boxed, so assigning the current value raises no notifications
            ' and triggers no reload.
            If Not Object.Equals(_ProtocolTypeCode, value) Then
                OnPropertyChanging()
                _ProtocolTypeCode = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim _ProtocolTypeCode As Integer

    Public Property DateFrom As Date?
        Get
            Return _DateFrom
        End Get
        Set(ByVal value As Date?)
            If Not Object.Equals(_DateFrom, value) Then
                OnPropertyChanging()
                _DateFrom = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim _DateFrom As Date?

    Public Property DateTo As Date?
        Get
            Return _DateTo
        End Get
        Set(ByVal value As Date?)
            If Not Object.Equals(_DateTo, value) Then
                OnPropertyChanging()
                _DateTo = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim _DateTo As Date?

    Public Property SelectedProtocol As Protocol
        Get
            Return _SelectedProtocol
        End Get
        Set(ByVal value As Protocol)
            If Not Object.Equals(_SelectedProtocol, value) Then
                OnPropertyChanging()
                _SelectedProtocol = value
                OnPropertyChanged()
            End If
        End Set
    End Property
    Dim _SelectedProtocol As Protocol

    ''' <summary>
    ''' The list is loaded lazily: the first read runs the query, and later reads return the cached
    ''' collection until a filter change replaces it.
    ''' </summary>
    Public ReadOnly Property Protocols As Protocols
        Get
            If _Protocols Is Nothing Then LoadProtocols()
            Return _Protocols
        End Get
    End Property
    Dim _Protocols As Protocols

    ''' <summary>
    ''' Builds a filter expression string from the current properties. A type code of 0 adds no type
    ''' condition. The date condition is added only when both bounds have values, so clearing either
    ''' date drops the date filter entirely.
    ''' </summary>
    Private Sub LoadProtocols()
        OnPropertyChanging(NameOf(Protocols))

        Dim sb As New StringBuilder

        '*** Protokolltyp
        If Me.ProtocolTypeCode = 0 Then
            'nothing to do
        Else
            sb.Append("([ProtocolTypeCode] = ")
            sb.Append(Me.ProtocolTypeCode)
            sb.Append(")")
        End If

        '*** Datum
        If Me.DateFrom.HasValue Then
            If Me.DateTo.HasValue Then
                ' " AND " is added only when a type condition is already present, so a date-only
                ' filter does not start with a dangling conjunction.
                If sb.Length > 0 Then sb.Append(" AND ")
                sb.Append("([ProtocolDate] >= '")
                ' Invariant formatting keeps the date literal independent of the user's culture
                ' settings.
                sb.Append(Me.DateFrom.Value.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo))
                sb.Append("'")

                sb.Append(" AND ")
                sb.Append("[ProtocolDate] < '")
                ' The upper bound is the day after DateTo and is exclusive, so records at any time
                ' on DateTo itself are included.
                sb.Append(Me.DateTo.Value.AddDays(1).ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo))
                sb.Append("')")
            End If
        End If

        _Protocols = Nothing
        ' A new collection replaces the old one on every reload. It is sorted newest first, for
        ' example "([ProtocolTypeCode] = 3) AND ([ProtocolDate] >= '…' AND [ProtocolDate] < '…')"
        ' ordered by ProtocolDate DESC.
        _Protocols = New Protocols(Me.TechDataMngr, True)
        _Protocols.Select(sb.ToString, "ProtocolDate DESC")

        OnPropertyChanged(NameOf(Protocols))
    End Sub

    ''' <summary>
    ''' Reacts to property names before the base class raises the event. A filter change reloads
    ''' first, so listeners of that property already see the new list. The Protocols notification
    ''' raised inside LoadProtocols passes through here too, but it matches no case, so it does not
    ''' recurse.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName>
                        Optional ByVal propertyName As String = Nothing)
        Select Case propertyName
            Case NameOf(Me.ProtocolTypeCode), NameOf(Me.DateFrom), NameOf(Me.DateTo)
                Me.LoadProtocols()
            Case NameOf(Me.SelectedProtocol)
                If Me.SelectedProtocol IsNot Nothing Then
                    ' Publishes the selected protocol's key as a report-server variable so reports
                    ' can target the current selection. Clearing the selection sets the variable
                    ' to Nothing.
                    Me.TechDataMngr.Application.ReportServer.Variables.Update(RptVariables.ActProtocolKey, Me.SelectedProtocol.Key)
                Else
                    Me.TechDataMngr.Application.ReportServer.Variables.Update(RptVariables.ActProtocolKey, Nothing)
                End If
        End Select

        MyBase.OnPropertyChanged(propertyName)
    End Sub


#Region "Commands"

    Public ReadOnly Property ShowDetailsCommand As System.Windows.Input.ICommand
        Get
            If _ShowDetails Is Nothing Then
                ' The command is created once. It can execute only while a protocol is selected.
                _ShowDetails = New UMRelayCommand(Me.GetType.Name,
                                  AddressOf ShowDetails,
                                  Function()
                                      If Me.SelectedProtocol Is Nothing Then
                                          Return False
                                      Else
                                          Return True
                                      End If
                                  End Function,
                                  NameOf(ShowDetailsCommand))
            End If
            Return _ShowDetails
        End Get
    End Property
    Dim _ShowDetails As System.Windows.Input.ICommand

    ''' <summary>
    ''' If the selected protocol has detail entries, the details window opens on that detail
    ''' collection. Otherwise the show window opens with this view model as its data.
    ''' </summary>
    Friend Sub ShowDetails()
        If Me.SelectedProtocol IsNot Nothing Then
            If Me.SelectedProtocol.ProtocolDetails.Count > 0 Then
                Common.WindowsManager.OpenWindow(Of ProtocolDetailsWindow)(Me.SelectedProtocol.ProtocolDetails, True, "", Nothing, Nothing)
            Else
                Common.WindowsManager.OpenWindow(Of ProtocolShowWindow)(Me, True, "", Nothing, Nothing)
            End If
        End If
    End Sub

    Public ReadOnly Property DeleteCommand As System.Windows.Input.ICommand
        Get
            If _Delete Is Nothing Then
                _Delete = New UMRelayCommand(Me.GetType.Name,
                                  AddressOf Delete,
                                  Function()
                                      If Me.SelectedProtocol Is Nothing Then
                                          Return False
                                      Else
                                          Return True
                                      End If
                                  End Function,
                                  NameOf(DeleteCommand))
            End If
            Return _Delete
        End Get
    End Property
    Dim _Delete As System.Windows.Input.ICommand

    ''' <summary>
    ''' Asks for confirmation, showing the protocol description. On Yes, it removes the selection
    ''' from the loaded collection and saves the collection.
    ''' </summary>
    Private Sub Delete()
        If Me.SelectedProtocol IsNot Nothing Then
            If MessageBox.Show(String.Format(TechnicalDataStrings.MsgTextReallyWantToDeleteProtocol, Me.SelectedProtocol.ProtocolDesc), TechnicalDataStrings.MagTitleRemoveAddress, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                Me.Protocols.Remove(Me.SelectedProtocol)
                Me.Protocols.Save(False)
            End If
        End If
    End Sub

    Public ReadOnly Property PrintProtCommand As System.Windows.Input.ICommand
        Get
            If _PrintProt Is Nothing Then
                ' Printing is disabled when nothing is selected and also when the selected
                ' protocol's ProtocolSource flag is True.
                _PrintProt = New UMRelayCommand(Me.GetType.Name,
                                  AddressOf PrintProt,
                                  Function()
                                      If Me.SelectedProtocol Is Nothing Then
                                          Return False
                                      ElseIf Me.SelectedProtocol.ProtocolSource = True Then
                                          Return False
                                      Else
                                          Return True
                                      End If
                                  End Function,
                                  NameOf(PrintProtCommand))
            End If
            Return _PrintProt
        End Get
    End Property
    Dim _PrintProt As System.Windows.Input.ICommand

    Private Sub PrintProt()
        If Me.SelectedProtocol IsNot Nothing Then
            Me.SelectedProtocol.Print()
        End If

    End Sub

    Public ReadOnly Property CloseWinCommand As System.Windows.Input.ICommand
        Get
            If _CloseWin Is Nothing Then
                ' The command takes the window to close as its parameter and can always execute. A
                ' null parameter is ignored by CloseWin.
                _CloseWin = New UMRelayCommand(Of System.Windows.Window)(Me.GetType.Name,
                                  AddressOf CloseWin,
                                  Function(win)
                                      Return True
                                  End Function,
                                  NameOf(CloseWinCommand))
            End If
            Return _CloseWin
        End Get
    End Property
    Dim _CloseWin As System.Windows.Input.ICommand

    Private Sub CloseWin(ByVal win As System.Windows.Window)
        If win IsNot Nothing Then
            win.Close()
        End If
    End Sub

#End Region

End Class
