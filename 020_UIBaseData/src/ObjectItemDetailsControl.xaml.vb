Imports System.Windows.Controls

''' <summary>
''' Interaction logic for ObjectItemDetailsControl.xaml
''' </summary>
Partial Public Class ObjectItemDetailsControl
    Inherits UserControl

End Class
