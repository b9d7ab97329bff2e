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

    ''' <summary>
    ''' The scale with this DeviceID (the floor scale keeps a scale's DeviceID in the registry).
    ''' </summary>
    Public Overloads Function Find(deviceId As String) As WeighingDevice
        Return FindItem("DeviceID", deviceId)
    End Function

End Class
