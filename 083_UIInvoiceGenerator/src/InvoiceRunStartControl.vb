' Declares a control class whose constructor only calls InitializeComponent.
Imports Api.Common.Core.Helper
Imports Api.Common.Core.TaskHandling
Imports Api.Common.InvoiceGenerator
Imports Ixtelix.Tasks

Public Class InvoiceRunStartControl

    ''' <summary>
    ''' InitializeComponent creates the child controls, so it runs before other setup.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
