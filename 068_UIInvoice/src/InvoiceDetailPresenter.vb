Imports System.Windows.Controls

''' <summary>
''' Area beside the version list of the footer that presents its content; the history document
''' itself opens in its own invoice window (FooterHistoryControl).
''' </summary>
Public Class InvoiceDetailPresenter
    Inherits ContentControl
End Class
