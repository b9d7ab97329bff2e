Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' Weighing records (tblWeighingData), all of them or those of one scale.
''' </summary>
<DisplayName("Wägedaten")>
<Description("Tabelle: tblWeighingData. Table for keeping the weighing records of all wheighing devices")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblWeighingData", DataTableName:="WeighingData", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class WeighingDatas
    Inherits Table(Of WeighingData, StationaryWeighingManager)

    Friend Sub New(manager As StationaryWeighingManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As StationaryWeighingManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As StationaryWeighingManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    ''' <summary>
    ''' The weighings of one scale; records added here get its key.
    ''' </summary>
    Friend Sub New(manager As StationaryWeighingManager, weighingDevice As WeighingDevice)
        MyBase.New(manager, Nothing, "([WeighingDeviceKey] = '" & weighingDevice.Key.ToString & "')", "")
        SetParentObj("WeighingDevice", weighingDevice)
    End Sub

    Friend ReadOnly Property WeighingDevice As WeighingDevice
        Get
            Return GetParentObj(Of WeighingDevice)("WeighingDevice")
        End Get
    End Property

    ''' <summary>
    ''' True when a loaded record carries this weight ID as its first or second weighing's ID.
    ''' </summary>
    Public Function ExistsWeightID(weightID As String) As Boolean
        Return Me.Any(Function(itm) String.Equals(itm.WeightID1, weightID) OrElse String.Equals(itm.WeightID2, weightID))
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As WeighingData)
        If item IsNot Nothing AndAlso WeighingDevice IsNot Nothing Then
            item.WeighingDeviceKey = WeighingDevice.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
