Option Explicit On
Option Infer Off
Option Strict On

Imports Ixtelix.Core
Imports Ixtelix.Data

Imports Gallanix.Dal
#Region "Namespace"

<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(
 TableName:="tblBarcodeTypes",
 FilteringOnServer:=True,
 DefaultSort:="")>
Partial Public Class BarcodeTypes

End Class
#End Region
