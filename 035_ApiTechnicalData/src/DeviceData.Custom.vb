Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Gallanix.Dal.Types

Partial Public Class DeviceData

End Class
