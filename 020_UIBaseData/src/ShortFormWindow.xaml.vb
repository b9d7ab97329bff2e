' Code-behind for several details controls, each updating a label with a live character counter
' for one text box; TextBlockDetailsControl adds no handler.
Imports System.Windows.Controls
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports Ixtelix.Windows.Tools
Imports Ixtelix.Data

Partial Public Class CPcarTypesDetailsControl

    Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Builds the counter from the current length and the box's limit, so 12 typed characters
        ' with MaxLength 200 show "(12/200)"; it is recomputed on every change.
        LbMaxLengthNotice.Content = $"({txtNotice.Text.Length}/{txtNotice.MaxLength})"
    End Sub
End Class


Public Class CPdriverQualisDetailsControl

    Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
        ' Same counter pattern, but it reads Notice_TB and writes into LbMaxLengthNotes.
        LbMaxLengthNotes.Content = $"({Notice_TB.Text.Length}/{Notice_TB.MaxLength})"
    End Sub
End Class

    Public Class IntBankTypeDetailsControl
        Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
            LbMaxLengthDesc.Content = $"({TxtDesc.Text.Length}/{TxtDesc.MaxLength})"
        End Sub
    End Class

    Public Class TextBlockDetailsControl

    End Class

    Partial Public Class VarTextDetailsControl
        Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)
            ' Counts txtDesc into LbMaxLengthDesc, in the same "(length/max)" format.
            LbMaxLengthDesc.Content = $"({txtDesc.Text.Length}/{txtDesc.MaxLength})"
        End Sub
    End Class
