' Lets the user choose a document type for the new header bound as DataContext. Focus starts on
' the type list, and the button stores the chosen type's key in user settings.
Imports System.Windows
Imports Api.Invoice
Imports Api.Financial

''' <summary>
''' Interaction logic for NewDocument.xaml
''' </summary>
Partial Public Class NewDocumentControl
    ''' <summary>
    ''' Returns Nothing whenever the DataContext is not a DocHdr.
    ''' </summary>
    Private ReadOnly Property NewDoc As DocHdr
        Get
            Return TryCast(Me.DataContext, DocHdr)
        End Get
    End Property

    Private Sub NewDocumentControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.iscDocTypeList.Focus()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Standard_BtnClick(sender As Object, e As RoutedEventArgs)
        
        ' Nothing is saved when no type is selected, so the previously stored key stays.
        If Not Me.iscDocTypeList.SelectedItem Is Nothing Then
            InvoiceSettings.Default.LastDocTypeKey = CType(Me.iscDocTypeList.SelectedValue, Guid)
            InvoiceSettings.Default.Save()
            
        End If
        
    End Sub
End Class
