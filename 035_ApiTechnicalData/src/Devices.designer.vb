Option Explicit On
Option Infer Off
Option Strict On

Imports Ixtelix.Core
Imports Ixtelix.Data
#Region "Namespace"

<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(
 TableName:="tblDevices",
 FilteringOnServer:=True,
 DefaultSort:="")>
Partial Public Class Devices

End Class
#End Region
