Imports Api
Imports Api.Address
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Windows.Controls

''' <summary>
''' Code-behind for the XAML, whose x:Class names UI.Invoice.FeesDetailsControl; renaming either
''' side breaks the link.
''' </summary>
Public Class FeesDetailsControl
End Class
