Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Ixtelix.Windows.Tools

Partial Class RtfEditorWindow

End Class
