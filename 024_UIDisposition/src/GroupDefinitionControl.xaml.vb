' Lets the user set or clear the display color stored on disposition group and order-type
' definition rows. Each handler takes the clicked element's DataContext, casts it to the row type
' it expects, and returns quietly on a mismatch. The pick handlers open a Windows Forms color
' dialog seeded from the stored ARGB integer string. They write back a new decimal string only
' when the user confirms, and the clear handlers reset the value to Nothing.
Imports System.Windows
Imports Api.Disposition

Public Class GroupDefinitionControl

    Private ReadOnly Property ViewModel As DispositionDashboardViewModel
        Get
            Return TryCast(DataContext, DispositionDashboardViewModel)
        End Get
    End Property

    Private Sub btnDispoGroupColor_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, FrameworkElement)
        If btn Is Nothing Then Return
        Dim grpDispo = TryCast(btn.DataContext, DispoGroupsDef)
        If grpDispo Is Nothing Then Return

        Using c = New Forms.ColorDialog()
            ' Only a non-blank stored value seeds the dialog, and CInt must parse it as an integer
            ' or the conversion throws.
            If grpDispo.GroupColor IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(grpDispo.GroupColor.ToString) Then
                c.Color = Drawing.Color.FromArgb(CInt(grpDispo.GroupColor))
            End If


            If c.ShowDialog() = Forms.DialogResult.OK Then
                grpDispo.GroupColor = c.Color.ToArgb.ToString

            End If

        End Using

    End Sub

    Private Sub btnDeleteDispoGroupColor_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, FrameworkElement)
        If btn Is Nothing Then Return
        Dim grpDispo = TryCast(btn.DataContext, DispoGroupsDef)
        If grpDispo Is Nothing Then Return
        ' With Nothing stored, the picker later opens on its default color.
        grpDispo.GroupColor = Nothing

    End Sub

    Private Sub btnDispoTypeColor_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, FrameworkElement)
        If btn Is Nothing Then Return
        Dim typeDispo = TryCast(btn.DataContext, DispoOrderTypesDef)
        If typeDispo Is Nothing Then Return

        Using c = New Forms.ColorDialog()
            If typeDispo.DispoTypeColor IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(typeDispo.DispoTypeColor.ToString) Then
                c.Color = Drawing.Color.FromArgb(CInt(typeDispo.DispoTypeColor))
            End If


            ' Same round-trip as the group color: the ARGB integer is saved as decimal text.
            If c.ShowDialog() = Forms.DialogResult.OK Then
                typeDispo.DispoTypeColor = c.Color.ToArgb.ToString

            End If

        End Using

    End Sub

    Private Sub btnDeleteDispoTypeColor_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, FrameworkElement)
        If btn Is Nothing Then Return
        Dim typeDispo = TryCast(btn.DataContext, DispoOrderTypesDef)
        If typeDispo Is Nothing Then Return
        typeDispo.DispoTypeColor = Nothing

    End Sub
End Class
