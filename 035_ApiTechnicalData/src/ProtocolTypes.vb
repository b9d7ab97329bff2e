Option Explicit On
Option Infer Off
Option Strict On

Imports Ixtelix.Data
Imports Ixtelix.ComponentModel.MultiLanguage
Imports Ixtelix.Core.Logging
Imports Gallanix.Dal
#Region "Namespace"

Partial Public Class ProtocolTypes

End Class
#End Region
