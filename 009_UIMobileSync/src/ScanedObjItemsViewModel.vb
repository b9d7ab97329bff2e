' A view model that wraps one ScanedObjectItems instance for binding and exposes it through a
' read-only property.
Imports System.ComponentModel
Imports Api.TechnicalData
Imports Api.Common
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.Core

Public Class ScanedObjItemsViewModel
    Inherits ViewModelBase

    Public Sub New(scanedObjectItems As ScanedObjectItems)
        If scanedObjectItems Is Nothing Then
            ' The field is assigned only here, so this guard means the property never returns
            ' Nothing.
            Throw New ArgumentNullException("scanedObjectItems")
        End If
        _ScanedObjectItems = scanedObjectItems
    End Sub

    Private _ScanedObjectItems As ScanedObjectItems
    Public ReadOnly Property ScanedObjectItems As ScanedObjectItems
        Get
            Return _ScanedObjectItems
        End Get
    End Property

End Class
