Imports Ixtelix.Data

''' <summary>
''' Partial Class for Tabel UMGroups
''' </summary>
<EntityClassMetadata(TableName:="tblUMGroups", DataTableName:="UMGroups")>
Partial Public Class UMGroup
    Inherits RowEncryption(Of UserMngmtManager)

End Class
