Imports System.ComponentModel

''' <summary>
''' Gives CashDropWindow's Closing handler a CloseCashDrop target that receives the cancel
''' arguments.
''' </summary>
Public Class CashDropViewModel

    ' Close Window Event
#Region "Close Window"
    ''' <summary>
    ''' Closes the CashDesk.
    ''' </summary>
    Public Sub CloseCashDrop(e As CancelEventArgs)

    End Sub
#End Region

End Class
