' Declares the handler signature for events that carry RptClickedEventArgs.
Imports System.Windows

Public Delegate Sub RptClickedEventHandler(sender As Object, e As RptClickedEventArgs)
