' Exposes one shared RoutedCommand instance for binding custom invoice actions.
Option Explicit On
Option Strict On

Imports System.Windows.Input

Public Module InvoiceCommands
    Public CustomRoutedCommand As New RoutedCommand
End Module
