' Backs a WPF settings control for invoices by keeping its inputs consistent through separate
' event handlers. The handlers share no state beyond the controls themselves. Two buttons step a
' value through the fixed sequence 1, 2, 3, 4, 6, 12 in either direction, three radio buttons are
' kept mutually exclusive in code, a date picker's calendar opens on today, and an IBAN box shows
' a length warning for Swiss, German and Austrian numbers as the user types.
Imports System.Windows
Imports System.Windows.Controls

Public Class InvoiceSettingsControl
    Private Sub CmdNext_Click(sender As Object, e As RoutedEventArgs)
        ' Each value advances to the next in 1, 2, 3, 4, 6, 12; 12 and any text outside the
        ' sequence, including empty, wrap to 1.
        If txt_PPY.Text = "1" Then
            txt_PPY.Text = "2"
        ElseIf txt_PPY.Text = "2" Then
            txt_PPY.Text = "3"
        ElseIf txt_PPY.Text = "3" Then
            txt_PPY.Text = "4"
        ElseIf txt_PPY.Text = "4" Then
            txt_PPY.Text = "6"
        ElseIf txt_PPY.Text = "6" Then
            txt_PPY.Text = "12"
        Else
            txt_PPY.Text = "1"
        End If
    End Sub

    Private Sub CmdBack_Click(sender As Object, e As RoutedEventArgs)
        ' Reverse of CmdNext_Click: 1 and any unrecognized text wrap to 12, so 6 goes to 4 but 5
        ' goes to 12.
        If txt_PPY.Text = "12" Then
            txt_PPY.Text = "6"
        ElseIf txt_PPY.Text = "6" Then
            txt_PPY.Text = "4"
        ElseIf txt_PPY.Text = "4" Then
            txt_PPY.Text = "3"
        ElseIf txt_PPY.Text = "3" Then
            txt_PPY.Text = "2"
        ElseIf txt_PPY.Text = "2" Then
            txt_PPY.Text = "1"
        Else
            txt_PPY.Text = "12"
        End If
    End Sub

    Private Sub dtp_PSD_CalendarOpened(sender As Object, e As RoutedEventArgs) Handles dtp_PSD.CalendarOpened
        ' Only moves the month shown when the calendar opens; the selected date is left as it was.
        dtp_PSD.DisplayDate = DateTime.Today
    End Sub

    Private Sub Rd_IPA_Checked(sender As Object, e As RoutedEventArgs)
        ' Clearing the other two makes the three radio buttons act as one group; each handler
        ' clears exactly the two that are not its own.
        rd_IPP.IsChecked = False
        rd_IPO.IsChecked = False
    End Sub


    Private Sub Rd_IPP_Checked(sender As Object, e As RoutedEventArgs)
        rd_IPA.IsChecked = False
        rd_IPO.IsChecked = False
    End Sub

    Private Sub Rd_IPO_Checked(sender As Object, e As RoutedEventArgs)
        rd_IPA.IsChecked = False
        rd_IPP.IsChecked = False
    End Sub

    Private Sub txtIBANNumber_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtIBANNumber.TextChanged

        Dim tbText As String = TryCast(sender, TextBox).Text
        ' Spaces are dropped before measuring, so grouped input like "DE89 3704" counts only its
        ' characters; the country prefix is compared case-insensitively.
        tbText = tbText.Replace(" ", "")
        'CHeck length accorsing to country
        If tbText.Length > 2 Then

            If tbText.Substring(0, 2).ToUpper = "CH" Then
                ' For example, a CH entry of 20 characters shows the warning, and reaching 21
                ' hides it again.
                If Not tbText.Length = 21 Then
                    IBANCheckMSG.IsEnabled = True
                    IBANCheckMSG.Visibility = Windows.Visibility.Visible
                    IBANCheckMSG.Content = "Schweizer IBAN Nummern müssen 21 Stellen lang sein!"
                Else
                    IBANCheckMSG.Visibility = Windows.Visibility.Collapsed
                    IBANCheckMSG.IsEnabled = False
                End If

            ElseIf tbText.Substring(0, 2).ToUpper = "DE" Then
                If Not tbText.Length = 22 Then
                    IBANCheckMSG.IsEnabled = True
                    IBANCheckMSG.Visibility = Windows.Visibility.Visible
                    IBANCheckMSG.Content = "Deutsche IBAN Nummern müssen 22 Stellen lang sein!"
                Else
                    IBANCheckMSG.Visibility = Windows.Visibility.Collapsed
                    IBANCheckMSG.IsEnabled = False
                End If

            ElseIf tbText.Substring(0, 2).ToUpper = "AT" Then
                If Not tbText.Length = 20 Then
                    IBANCheckMSG.IsEnabled = True
                    IBANCheckMSG.Visibility = Windows.Visibility.Visible
                    IBANCheckMSG.Content = "Oestereichische IBAN Nummern müssen 20 Stellen lang sein!"
                Else
                    IBANCheckMSG.Visibility = Windows.Visibility.Collapsed
                    IBANCheckMSG.IsEnabled = False
                End If
            Else
                IBANCheckMSG.Visibility = Windows.Visibility.Collapsed
                IBANCheckMSG.IsEnabled = False
            End If
        Else
            ' Two or fewer characters cannot show a full country prefix, so the warning is hidden,
            ' just as it is for unknown prefixes.
            IBANCheckMSG.Visibility = Windows.Visibility.Collapsed
            IBANCheckMSG.IsEnabled = False
        End If
    End Sub
End Class
