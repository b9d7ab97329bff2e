' Lets the user choose two values, Gut and Klasse, and writes them into matching rows of a
' tab-separated temporary file. The caller supplies the file path and a date string. Only rows
' with the marker in column 23 and that exact date in column 10 get the new values in columns 1
' and 2. Cancel requires a Yes confirmation and leaves stp False.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows

Imports Ixtelix.Windows.Tools

Imports Ixtelix.UserManagement.UI

Public Class WasteTypeWindow
    Inherits UMWindowRights
    Public Temp_file_name As String
    Public stp As Boolean = True
    Public dates As String

    Public Sub New(Temp_file As String, dt As String)

        ' This call is required by the InitializeComponent method.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent call.
        Temp_file_name = Temp_file
        ' The date is kept for row filtering and is also shown in the date field of the wastetype
        ' control.
        dates = dt
        wastetype.txt_datum.Text = dt
    End Sub

    Private Sub read()
        Dim fileFrom As String()
        Dim fileContent As List(Of String)
        fileFrom = File.ReadAllLines(Temp_file_name)
        fileContent = fileFrom.ToList()
        Dim count As Integer = fileContent.Count()
        Dim strline As String() = Nothing
        Dim line As String = Nothing
        For Each i In fileContent
            strline = i.Split(ControlChars.Tab)
            Select Case strline(23)
                Case "XXXXXXXX"
            End Select
        Next

        For i = 0 To count - 1
            If i <= count - 1 And i >= 0 Then
                strline = fileContent(i).Split(ControlChars.Tab)
                ' Both tests are exact string comparisons, so a date written in another format in
                ' column 10 does not match and the row is left unchanged.
                If strline(23) = "XXXXXXXX" AndAlso strline(10) = dates Then

                    ' SelectedValue must be set on both combo boxes, otherwise ToString throws
                    ' before the file is written.
                    strline(1) = wastetype.cb_G.SelectedValue.ToString  ' g_id Gut
                    strline(2) = wastetype.cb_K.SelectedValue.ToString  ' k_id Klasse
                    fileContent.RemoveAt(i)
                    For Each s In strline
                        ' Rejoining adds a tab after each field, including the last one, so each
                        ' rewritten row ends with a tab.
                        line = line & s & ControlChars.Tab
                    Next
                    fileContent.Insert(i, line)
                    line = Nothing
                End If

            End If
        Next

        ' The whole file is rewritten, including rows that matched no filter.
        File.WriteAllLines(Temp_file_name, fileContent)
    End Sub


    Private Sub cmdRead_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdRead.Click
        read()
        Me.Close()
    End Sub

    Private Sub wastetype_LayoutUpdated(sender As Object, e As EventArgs) Handles wastetype.LayoutUpdated
        ' When exactly one combo box has a value, neither branch runs and the button keeps its
        ' previous state.
        If wastetype.cb_G.DisplayMemberValue Is Nothing And wastetype.cb_K.DisplayMemberValue Is Nothing Then
            cmdRead.IsEnabled = False
        ElseIf wastetype.cb_G.DisplayMemberValue IsNot Nothing And wastetype.cb_K.DisplayMemberValue IsNot Nothing Then
            cmdRead.IsEnabled = True
        End If
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As Windows.RoutedEventArgs) Handles cmdCancel.Click

        If MessageBox.Show(BalanceStrings.MsgQuestionSureWantToStopProcess, BalanceStrings.MsgTitleWarning, MessageBoxButton.YesNo, MessageBoxImage.Exclamation, MessageBoxResult.No) = MessageBoxResult.Yes Then
            stp = False
            Me.Close()
        End If
    End Sub

    Private Sub WasteTypeWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub WasteTypeWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub
End Class
