Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The scales (tblWeighingDevice).
''' </summary>
<DisplayName("Waagen")>
<Description("Tabelle: tblWeighingDevice. Table for wheighing devices and there technical and supplier infos")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblWeighingDevice", DataTableName:="WeighingDevice", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class WeighingDevices
    Inherits Table(Of WeighingDevice, StationaryWeighingManager)

    Friend Sub New(manager As StationaryWeighingManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As StationaryWeighingManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

End Class
