Imports System.Windows.Controls

''' <summary>
''' Interaction logic for CP_vehiclesDetailsControl.xaml
''' </summary>
Partial Public Class CPvehiclesDetailsControl
    Inherits UserControl

End Class
