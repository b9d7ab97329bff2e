Imports System.ComponentModel
Imports System.Windows


''' <summary>
''' All fields bind to SelObjectitem in XAML; this class adds no logic.
''' </summary>
Public Class ObjectItemsPricesControl

   Public Sub New()

      ' Dieser Aufruf ist für den Designer erforderlich.
      InitializeComponent()

      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

   End Sub

End Class
