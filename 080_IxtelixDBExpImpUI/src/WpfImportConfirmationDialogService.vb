''' <summary>
''' Shows the import confirmation window modally, with the view model as its DataContext, after
''' making sure the shared style assemblies are loaded. It returns True only when the dialog result
''' is True; a null result from closing the window another way gives False.
''' </summary>
Friend NotInheritable Class WpfImportConfirmationDialogService
    Implements IImportConfirmationDialogService

    Public Function ShowDialog(owner As Windows.Window, viewModel As ImportConfirmationViewModel) As Boolean Implements IImportConfirmationDialogService.ShowDialog
        If viewModel Is Nothing Then Throw New ArgumentNullException(NameOf(viewModel))

        Dim window = CreateWindow(viewModel)
        If owner IsNot Nothing Then window.Owner = owner

        Return window.ShowDialog().GetValueOrDefault(False)
    End Function

    Private Shared Function CreateWindow(viewModel As ImportConfirmationViewModel) As Windows.Window
        SharedStyleAssemblyLoader.EnsureLoaded()

        Return New ImportConfirmationWindow() With {
            .DataContext = viewModel
        }
    End Function

End Class
