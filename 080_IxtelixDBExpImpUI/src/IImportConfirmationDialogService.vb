' Internal contract that shows an import confirmation view model over an owner window and returns
' a Boolean answer.
Imports System.Windows

Friend Interface IImportConfirmationDialogService
    Function ShowDialog(owner As Window, viewModel As ImportConfirmationViewModel) As Boolean
End Interface
