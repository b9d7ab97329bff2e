' Edits one WasteData record, taken from the DataContext, inside a dialog window. Picking an
' object item splits its value into waste type key, area code and object number, and editing any
' of those text boxes rebuilds the full number. On load the control stamps manual-entry defaults
' and hooks the window's Closing event. The btnClicked flag, set by the Save and Cancel buttons,
' tells that Closing handler whether to skip its own unsaved-changes prompt.
Imports Api.Balance
Imports Ixtelix.Data
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Public Class WasteDataDetailControl

    Public Sub New()
        InitializeComponent()
    End Sub

    Private _WasteData As WasteData
    Private ReadOnly Property WasteData As WasteData
        Get
            ' Only a successful cast is cached, so once set, a later DataContext change is not
            ' seen.
            If _WasteData Is Nothing Then _WasteData = TryCast(DataContext, WasteData)
            Return _WasteData
        End Get
    End Property

    Private _objectItems As Api.Parts.ObjectItems
    Private ReadOnly Property ObjectItems As Api.Parts.ObjectItems
        Get
            If _objectItems Is Nothing Then
                If WasteData Is Nothing Then Return Nothing
                ' A null result is not cached, so access is retried until a WasteData is present.
                _objectItems = TryCast(WasteData.Manager.Application.PartsManager.ObjectItems, Api.Parts.ObjectItems)
            End If
            Return _objectItems
        End Get
    End Property

    ''' <summary>
    ''' While True, Win_Closing returns at once because a button already decided the dialog result.
    ''' </summary>
    Private btnClicked As Boolean

    Private Sub EditButtonsControl_CancelButtonClick(sender As Object, e As RoutedEventArgs)
        btnClicked = True
        ' The default button is No, so dismissing the prompt keeps the dialog open.
        Dim result As MessageBoxResult = MessageBox.Show(BalanceStrings.MsgQuestionDoNotSave, BalanceStrings.MsgTitleSaveQuestion, MessageBoxButton.YesNo, MessageBoxImage.Warning, MessageBoxResult.No)
        If result = MessageBoxResult.Yes Then
            UIHelper.GetWindow(Me).DialogResult = False
            UIHelper.GetWindow(Me).Close()
        End If
        ' Resetting the flag lets a later close through the window frame still ask about unsaved
        ' changes.
        If result = MessageBoxResult.No Then
            btnClicked = False
            EdtBtn.CancelButtonIsEnabled = True
        End If
    End Sub

    Private Sub EdtBtn_SaveButtonClick(sender As Object, e As RoutedEventArgs)
        btnClicked = True
        UIHelper.GetWindow(Me).DialogResult = True
        UIHelper.GetWindow(Me).Close()
    End Sub

    Private Sub iscObjectItems_SelectedValueChanged(sender As Object, e As RoutedEventArgs) Handles iscObjectItems.SelectedValueChanged
        If WasteData Is Nothing Then
            Return
        End If
        Dim oi As Api.Parts.ObjectItem
        oi = TryCast(iscObjectItems.SelectedItem, Api.Parts.ObjectItem)
        If oi Is Nothing Then
            Return
        End If
        Dim s As String = CStr(iscObjectItems.SelectedValue)
        If s = "" Then
            Return
        End If
        ' For example, "A12345" gives key "A", area "12" and number "345". A value shorter than
        ' three characters makes Substring throw.
        WasteData.WasteTypeKey = s.Substring(0, 1)
        WasteData.AreaCode = s.Substring(1, 2)
        WasteData.ObjectNbr = s.Substring(3)
        WasteData.ObjectNbrFull = s
        If oi IsNot Nothing Then
            WasteData.ObjectItemKey = oi.Key
            WasteData.UpdateAdressTexts()
        End If
    End Sub


    Private Sub txtWasteTypeKey_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtWasteTypeKey.TextChanged
        If WasteData Is Nothing Then Return

        ' All three part boxes use this same call to rebuild the full object number from the
        ' current parts.
        WasteData.UpdateObjectNbrFull(ObjectItems)
    End Sub

    Private Sub txtAreaCode_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtAreaCode.TextChanged
        If WasteData Is Nothing Then Return

        WasteData.UpdateObjectNbrFull(ObjectItems)
    End Sub

    Private Sub txtObjectNbr_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtObjectNbr.TextChanged
        If WasteData Is Nothing Then Return

        WasteData.UpdateObjectNbrFull(ObjectItems)
    End Sub

    Private Sub ManualRecordDetailControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If WasteData IsNot Nothing Then
            ' These defaults mark the record as a manual entry whenever the control loads with
            ' data.
            WasteData.ReadStatus = True
            WasteData.FillType = "C"
            WasteData.ErrorCode = "0"
            WasteData.CalcStatus = "Manuell"
            WasteData.Date = Date.Today
            ' A fixed base date is used, so only the time of day varies.
            WasteData.Time = New Date(1899, 12, 30, Date.Now.Hour, Date.Now.Minute, Date.Now.Second)
        End If

        ' A handler is added on every Loaded event, so a control that loads again subscribes
        ' again.
        AddHandler UIHelper.GetWindow(Me).Closing, New CancelEventHandler(AddressOf Win_Closing)
    End Sub


    Private Sub Win_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)
        If btnClicked Then Return
        If WasteData Is Nothing Then Return

        Dim win As Window = TryCast(sender, Window)
        If win Is Nothing Then Return

        ' This direct cast throws if WasteData is not a DataRowObject.
        Dim dro = CType(WasteData, DataRowObject)
        If dro.HasChanges Then
            Dim result As MessageBoxResult = MessageBox.Show(UI.Common.GlobalStrings.MsgQuestionSaveChanges, UI.Common.GlobalStrings.MsgTitleSaveChanges, MessageBoxButton.YesNoCancel, MessageBoxImage.Warning, MessageBoxResult.Cancel)
            If result = MessageBoxResult.Yes Then
                win.DialogResult = True
                Return
            End If
            If result = MessageBoxResult.No Then
                win.DialogResult = False
                Return
            End If
            ' Cancel, or closing the prompt, stops the window from closing and keeps the edits.
            e.Cancel = True
        End If
    End Sub
End Class
