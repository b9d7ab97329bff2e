Imports System.Windows.Controls

''' <summary>
''' Interaction logic for PartDetailsControl.xaml
''' </summary>
Partial Public Class PartDetailsControl
    Inherits UserControl

End Class
