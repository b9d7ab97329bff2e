Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The survey kiosks (tblRecStatisticDevice).
''' </summary>
<DisplayName("Statistik-Geräteeinstellungen")>
<Description("Tabelle: tblRecStatisticDevice. Main / Devicetable for smileystatistic used by recycling centers and needed for statistics for the gouvernemen")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblRecStatisticDevice", DataTableName:="RecStatisticDevice", ConflictOption:=Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class RecStatisticDevices
    Inherits Table(Of RecStatisticDevice, StatisticManager)

    Friend Sub New(manager As StatisticManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As StatisticManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    ''' <summary>
    ''' Nothing for an empty list or no match.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As RecStatisticDevice
        Return If(Count <= 0, Nothing, Me.Where(Function(itm) itm.Key.Equals(key)).FirstOrDefault)
    End Function

    ''' <summary>
    ''' The kiosk set up for this computer: the first one whose UsedOnDevice holds this machine's
    ''' name (case ignored); Nothing when none does.
    ''' </summary>
    Public Function FindOnCurrentDevice() As RecStatisticDevice
        Return Me.FirstOrDefault(Function(itm) String.Equals(itm.UsedOnDevice, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
    End Function

End Class
