Imports System.Windows.Controls

''' <summary>
''' Interaction logic for CompanyDetailsControl.xaml
''' </summary>
Partial Public Class CompanyDetailsControl
    Inherits UserControl

End Class
