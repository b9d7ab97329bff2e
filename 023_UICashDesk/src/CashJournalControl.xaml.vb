' Shows a receipt popup for the cash journal row under the mouse in the dgCashJournals grid. On
' row enter, a new popup ReceiptData is placed on the CashDeskViewModel taken from DataContext,
' filled from the hovered journal, and the row is highlighted. On row leave, the highlight is
' removed, the popup closes and Cancel is called on the application's parts collection. Leaving
' the whole grid also closes the popup.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media


''' <summary>
''' Interaction logic for CashJournalControl.xaml
''' </summary>
Partial Public Class CashJournalControl

    ''' <summary>
    ''' Looked up from DataContext on every access; it is Nothing when the DataContext is of another
    ''' type.
    ''' </summary>
    Private ReadOnly Property CashDeskViewModel() As CashDeskViewModel
        Get
            Return TryCast(DataContext, CashDeskViewModel)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Row_MouseEnter(Sender As Object, e As System.Windows.Input.MouseEventArgs)

        Dim CashJournalRow As DataGridRow = TryCast(e.Source, DataGridRow)
        Dim CashJournal As Api.CashDesk.CashJournal = TryCast(CashJournalRow.Item, Api.CashDesk.CashJournal)

        If CashJournal IsNot Nothing Then
            ' A fresh ReceiptData is built for each hover, so details from a previously hovered
            ' row are replaced rather than reused.
            CashDeskViewModel.PopUpReceiptData = New Api.CashDesk.ReceiptData(CashDeskViewModel.CashDeskManager) With {
                .IsPopUp = True
            }
            ' Fills the popup data from the hovered journal before the popup is opened.
            CashDeskViewModel.GetRcptDetFromSelectedJournal(CashJournal, CashDeskViewModel.PopUpReceiptData)
            ReceiptPopUp.IsOpen = True
            CashJournalRow.Background = Brushes.LightGray
        End If

    End Sub

    Private Sub Row_MouseLeave(Sender As Object, e As System.Windows.Input.MouseEventArgs)

        Dim CashJournal As DataGridRow = TryCast(e.Source, DataGridRow)

        CashJournal.Background = Brushes.White
        ReceiptPopUp.IsOpen = False
        If CashDeskViewModel IsNot Nothing Then
            ' Only reached when a view model is present.
            CashDeskViewModel.CashDeskManager.Application.PartsManager.Parts.Cancel()
        End If

    End Sub

    Private Sub dgCashJournals_MouseLeave(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles dgCashJournals.MouseLeave

        ReceiptPopUp.IsOpen = False

    End Sub

    Private Sub ReceiptPopUp_Initialized(sender As Object, e As EventArgs) Handles ReceiptPopUp.Initialized

        ' Hides the PartQuantity element of the popup content once, when the popup initializes.
        PopUpContent.PartQuantity.Visibility = Visibility.Collapsed

    End Sub

End Class
