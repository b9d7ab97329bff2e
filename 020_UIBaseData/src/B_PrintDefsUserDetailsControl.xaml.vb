' Lets the user pick or clear the printer settings of the print definition bound as DataContext.
' The print button opens a Windows Forms print dialog filled with the stored settings or with
' fresh defaults, and writes the chosen settings back only when the user confirms with OK. The
' remove button sets the settings to Nothing.
Imports System.Drawing.Printing
Imports System.Windows.Controls
Imports Api.Invoice

''' <summary>
''' Interaction logic for B_PrintDefsUserDetailsControl.xaml
''' </summary>
Partial Public Class B_PrintDefsUserDetailsControl
    Inherits UserControl

    ''' <summary>
    ''' Returns Nothing when the DataContext is unset or of another type, so both handlers check it
    ''' first and then do nothing.
    ''' </summary>
    Public ReadOnly Property PrintDefsUser As PrintDefsUser
        Get
            Return TryCast(DataContext, PrintDefsUser)
        End Get
    End Property

    Private Sub btnPrint_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnPrint.Click

        ' check if we have a print definition object
        If PrintDefsUser Is Nothing Then Return

        Using dlg As New System.Windows.Forms.PrintDialog

            dlg.UseEXDialog = True

            If PrintDefsUser.PtrSettings Is Nothing Then
                dlg.PrinterSettings = New PrinterSettings
            Else
                dlg.PrinterSettings = PrintDefsUser.PrinterSettings

            End If

            If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                PrintDefsUser.PrinterSettings = dlg.PrinterSettings
            End If

        End Using

    End Sub

    Private Sub btnRemovePrinter_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnRemovePrinter.Click
        ' check if we have a print definition object
        If PrintDefsUser Is Nothing Then Return
        PrintDefsUser.PrinterSettings = Nothing
    End Sub
End Class
