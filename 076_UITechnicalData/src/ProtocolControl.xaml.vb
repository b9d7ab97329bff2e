' Declares the ProtocolControl type as a UserControl with no members.
Imports Ixtelix.Data
Imports System.Windows.Controls

Public Class ProtocolControl
  Inherits UserControl

End Class
