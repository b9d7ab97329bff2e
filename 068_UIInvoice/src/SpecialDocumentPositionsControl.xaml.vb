Imports Api
Imports Api.Financial
Imports Api.Invoice
Imports Ixtelix.Application
Imports Ixtelix.Windows
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Input
Imports Ixtelix.Windows.Tools
Imports System.Windows
Imports System.Windows.Controls

Public Class SpecialDocumentPositionsControl

End Class
