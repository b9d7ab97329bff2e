' Code-behind whose constructor only loads the layout defined in the paired XAML.
Imports System.Windows.Controls

Imports Ixtelix.Windows.Controls

Public Class TourDetailsControl

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
