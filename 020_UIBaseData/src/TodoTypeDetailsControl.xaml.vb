Option Strict On
Option Explicit On


Imports System.Windows
Imports System.Windows.Controls
Imports Api.Invoice
Imports Api.Disposition
Imports System.Drawing


Public Class TodoTypeDetailsControl
    Inherits UserControl

    Private _TodoType As TodoType

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub


    Public ReadOnly Property TodoType() As TodoType
        Get
            If _TodoType Is Nothing Then
                _TodoType = TryCast(DataContext, TodoType)
            End If
            Return _TodoType
        End Get
    End Property

    Private Sub SystemParamControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        _TodoType = Nothing
    End Sub

    Private Sub btnColor_Click(sender As Object, e As RoutedEventArgs)
        If TodoType IsNot Nothing Then
            Using cDialog As New System.Windows.Forms.ColorDialog()
                If Not String.IsNullOrWhiteSpace(TodoType.TodoColor) Then
                    ' The stored text is converted to an integer, so "-65536" seeds the dialog
                    ' with opaque red.
                    cDialog.Color = System.Drawing.Color.FromArgb(CType(TodoType.TodoColor, Integer))
                End If
                If (cDialog.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
                    Dim selectColor = New System.Windows.Media.SolidColorBrush()
                    selectColor.Color = System.Windows.Media.Color.FromArgb(cDialog.Color.A, cDialog.Color.R, cDialog.Color.G, cDialog.Color.B)
                    ' Saved as signed ToArgb text, e.g. opaque red becomes "-65536".
                    TodoType.TodoColor = cDialog.Color.ToArgb().ToString()
                End If
            End Using
        End If
    End Sub

    Private Sub BtnDeleteColor_Click(sender As Object, e As RoutedEventArgs)
        If TodoType IsNot Nothing Then
            ' With the colour cleared, the next dialog opens without a seeded colour.
            TodoType.TodoColor = Nothing
        End If
    End Sub
End Class
