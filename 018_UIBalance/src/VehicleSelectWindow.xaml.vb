' Lets the user pick a vehicle and writes it into a tab-separated temporary file whose path the
' caller supplies. Read rewrites the file and closes the window. Cancel closes only after a Yes
' confirmation, leaving the public stp field False. Window size and position are restored on
' initialization and saved on closing.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Imports Ixtelix.Windows.Tools

Imports Ixtelix.UserManagement.UI

Public Class VehicleSelectWindow
    Inherits UMWindowRights

#Region "Declarations"

    Public Temp_file_name As String

    Public stp As Boolean = True
#End Region

#Region "Construction and destruction"

    Public Sub New(file As String)

        ' This call is required by the InitializeComponent method.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent call.
        Temp_file_name = file

    End Sub

#End Region

#Region "Event Handling"
    Private Sub read()
        Dim fileFrom As String()
        Dim fileContent As List(Of String)
        fileFrom = File.ReadAllLines(Temp_file_name)
        fileContent = fileFrom.ToList()
        Dim count As Integer = fileContent.Count()
        Dim strline As String() = Nothing
        Dim line As String = Nothing

        For i = 0 To count - 1
            strline = fileContent(i).Split(ControlChars.Tab)
            ' Column 14 of each row is overwritten with the selected vehicle's text, so every row
            ' must have at least 15 tab-separated fields or indexing throws.
            strline(14) = VehicleSelect.iscVehicles.SelectedItem.ToString
            ' Removing and reinserting at the same index replaces the row in place, so row order
            ' and row count stay unchanged.
            fileContent.RemoveAt(i)
            For Each s In strline
                ' The row is rebuilt with a tab after every field, including the last: fields a,
                ' b, c become "a<TAB>b<TAB>c<TAB>".
                line = line & s & ControlChars.Tab
            Next
            fileContent.Insert(i, line)
            line = Nothing
        Next
        File.WriteAllLines(Temp_file_name, fileContent)
    End Sub


#End Region

    Private Sub cmdRead_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdRead.Click
        read()
        Me.Close()
    End Sub

    Private Sub VehicleSelect_LayoutUpdated(sender As Object, e As EventArgs) Handles VehicleSelect.LayoutUpdated
        ' Checked on every layout pass of the selector, so the Read button follows whether a
        ' vehicle is currently displayed.
        If VehicleSelect.iscVehicles.DisplayMemberValue Is Nothing Then
            cmdRead.IsEnabled = False
        ElseIf VehicleSelect.iscVehicles.DisplayMemberValue IsNot Nothing Then
            cmdRead.IsEnabled = True
        End If
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdCancel.Click
        If MessageBox.Show(BalanceStrings.MsgQuestionSureWantToStopProcess, BalanceStrings.MsgTitleWarning, MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No) = MessageBoxResult.Yes Then
            stp = False
            Me.Close()
        End If
    End Sub

    Private Sub VehicleSelectWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub VehicleSelectWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
End Class
