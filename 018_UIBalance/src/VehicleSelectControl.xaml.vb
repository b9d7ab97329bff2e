Imports System.Windows.Controls

''' <summary>
''' This control has no code beyond loading its XAML; the vehicle picker is iscVehicles.
''' </summary>
Public Class VehicleSelectControl

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
