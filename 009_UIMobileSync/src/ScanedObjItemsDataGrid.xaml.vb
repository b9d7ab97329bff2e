Imports System.Windows.Controls

''' <summary>
''' Interaction logic for ScanedObjItemsDataGrid.xaml
''' </summary>
Partial Public Class ScanedObjItemsDataGrid
    Inherits UserControl

#Region "Constructors"

    ''' <summary>
    ''' Only InitializeComponent runs here; this class sets no items or columns.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

End Class
