' Shows the system base data tables in one shared control and restores the window's size and
' position between sessions. When the window loads, it reads collections from the
' TechnicalDataManager in DataContext and from the managers that manager's Application exposes. It
' passes them to the control as a list of sources. If DataContext holds another type, the control
' is left empty.
Imports System.ComponentModel
Imports System.Windows
Imports Api.TechnicalData
Imports Ixtelix.UserManagement.UI
Imports Ixtelix.Windows.Tools
Imports UI.Common

Partial Public Class SystemBaseDataWindow
    Inherits UMWindowRights

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' returns the correct DataContext
    ''' </summary>
    Private ReadOnly Property Manager As TechnicalDataManager
        Get
            ' TryCast yields Nothing instead of throwing when DataContext is unset or of another
            ' type, which the Loaded handler checks.
            Return TryCast(DataContext, TechnicalDataManager)
        End Get
    End Property
    Private Sub SystemBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Saves size and position on closing so the Initialized handler can restore them the next
        ' time the window opens.
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub
    Private Sub SystemBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag packs three pipe-separated parts: the number 33, then the group and item menu
        ' captions.
        Me.Tag = $"{33}|{MenuStrings.MenuGrpBasisData}|{MenuStrings.MenuItmSystem}"
    End Sub

    Private Sub SystemBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        If Manager IsNot Nothing Then
            Dim SourceData As New List(Of ItemsSourceInfo)
            ' Entries take one of two forms: a collection with the result of CheckGridEditable for
            ' its type, or a collection with a details control type and the name of a control.
            SourceData.Add(New ItemsSourceInfo(Manager.ProtocolTypes,
                                              Manager.Application.CheckGridEditable(GetType(ProtocolTypes))))

            SourceData.Add(New ItemsSourceInfo(Manager.Devices, GetType(DeviceDetailsControl), "txbDeviceName"))

            SourceData.Add(New ItemsSourceInfo(Manager.BarcodeTypes,
                                               Manager.Application.CheckGridEditable(GetType(BarcodeTypes))))


            SourceData.Add(New ItemsSourceInfo(Manager.Application.CashDeskManager.CashDevices,
                                               GetType(CashDeviceDetailsControl),
                                               "txbDeviceName"))

            SourceData.Add(New ItemsSourceInfo(Manager.Application.BaseDataManager.VarTexts,
                                                   GetType(VarTextDetailsControl),
                                                   "txbVarName"))

            SourceData.Add(New ItemsSourceInfo(Manager.Application.InvoiceManager.PrinterDefNames,
                                               Manager.Application.CheckGridEditable(GetType(Api.Invoice.PrinterDefNames))))

            SourceData.Add(New ItemsSourceInfo(Manager.Application.InvoiceManager.PrintDefsUsers,
                                                   GetType(B_PrintDefsUserDetailsControl),
                                                   "iscPrintDefinition"))

            SourceData.Add(New ItemsSourceInfo(Manager.Application.StationaryWeighingManager.WeighingDevices,
                                               GetType(WeighingDeviceDetailsControl),
                                               "txbDeviceName"))

            SourceData.Add(New ItemsSourceInfo(Manager.DigitalTypes,
                                               Manager.Application.CheckGridEditable(GetType(DigitalTypes))))

            ' Every Loaded event builds a new list and replaces the previous one.
            cdc.ItemsCollection = SourceData

        End If
    End Sub
End Class
