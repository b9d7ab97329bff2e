' Declares the ProtocolDetailsControl type with no members of its own.
Imports Ixtelix.Data

Public Class ProtocolDetailsControl

End Class
