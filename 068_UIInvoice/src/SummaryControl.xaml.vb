' Keeps four percentage and amount boxes of the invoice summary from staying empty: as soon as one
' is cleared, even by deleting its last character, its text is reset to "0.00".
Imports System.Windows.Controls

Public Class SummaryControl

#Region " Private Methods "


    Private Sub txtInvDeductionPct_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtInvDeductionPct.TextChanged

        If txtInvDeductionPct.Text = "" OrElse txtInvDeductionPct.Text = Nothing Then
            ' Assigning Text raises TextChanged again, but the new value is not empty, so the
            ' second call ends without another change.
            txtInvDeductionPct.Text = "0.00"
        End If

    End Sub

    Private Sub txtInvAddPct_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtInvAddPct.TextChanged

        If txtInvAddPct.Text = "" OrElse txtInvAddPct.Text = Nothing Then
            txtInvAddPct.Text = "0.00"
        End If

    End Sub

    Private Sub txtInvDeductionAmt_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtInvDeductionAmt.TextChanged

        If txtInvDeductionAmt.Text = "" OrElse txtInvDeductionAmt.Text = Nothing Then
            txtInvDeductionAmt.Text = "0.00"
        End If

    End Sub

    Private Sub txtInvAddAmt_TextChanged(sender As Object, e As TextChangedEventArgs) Handles txtInvAddAmt.TextChanged

        If txtInvAddAmt.Text = "" OrElse txtInvAddAmt.Text = Nothing Then
            txtInvAddAmt.Text = "0.00"
        End If

    End Sub


#End Region

End Class
