' Declares the view as a MainControl subclass that adds no members of its own.
Imports System.Windows.Controls
Imports Api.Invoice
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.BaseData

Public Class InvoiceBrowserView : Inherits MainControl
End Class
