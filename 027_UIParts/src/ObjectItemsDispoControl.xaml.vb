Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

Imports Api.Common
Imports Api.Parts


''' <summary>
''' Every field binds to CurrentObjectItm of the inherited DataContext; no code logic.
''' </summary>
Public Class ObjectItemsDispoControl

   Public Sub New()

      ' Dieser Aufruf ist für den Designer erforderlich.
      InitializeComponent()

      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

   End Sub

End Class
