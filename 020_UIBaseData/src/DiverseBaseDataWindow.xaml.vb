' Builds the miscellaneous base-data window's list of lookup collections for cdc from a
' BaseDataManager found in DataContext. It also pulls in collections that belong to other managers
' reached through Manager.Application. Initialized restores size and position and sets the menu
' Tag. Closing stores them again through WinStateSaver. If DataContext is not a BaseDataManager,
' Loaded returns before any list is built.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Base
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class DiverseBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get manager"
    Private ReadOnly Property Manager As BaseDataManager
        Get
            Return TryCast(DataContext, Api.Base.BaseDataManager)
        End Get
    End Property
#End Region

#Region "Window Closing, Initialized, Loaded"

    Private Sub DiverseBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub DiverseBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Produces "29|" + group caption + "|" + MenuItmDiverse; only the leading number and the
        ' item caption differ from the other windows' Tags.
        Tag = String.Format("29|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmDiverse)
    End Sub

    Private Sub DiverseBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)

        ' The first six entries read collections straight from this BaseDataManager. Each of them
        ' except TextBlocks passes the Boolean from CheckGridEditable.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Holidays,
                                                    Manager.Application.CheckGridEditable(GetType(Holidays))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.LangCodes,
                                                    Manager.Application.CheckGridEditable(GetType(LangCodes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Periods,
                                                    Manager.Application.CheckGridEditable(GetType(Periods))))
        ' TextBlocks names a details control, TextBlockDetailsControl, and its member "txtTBName"
        ' through NameOf, instead of an editability flag.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.TextBlocks,
                                                    GetType(TextBlockDetailsControl),
                                                    NameOf(TextBlockDetailsControl.txtTBName)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Units,
                                                    Manager.Application.CheckGridEditable(GetType(Units))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.EmpTypes,
                                                    Manager.Application.CheckGridEditable(GetType(EmpTypes))))
        ' From here on, collections come from other managers reached through Manager.Application.
        ' Their entity types carry full namespaces because only Api.Base is imported in this file.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.ContainersCleaningManager.TourTypes,
                                                    Manager.Application.CheckGridEditable(GetType(Api.ContainersCleaning.TourTypes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.FinancialManager.Countries,
                                                    Manager.Application.CheckGridEditable(GetType(Api.Financial.Countries))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.BalanceManager.WasteTypes,
                                                    Manager.Application.CheckGridEditable(GetType(Api.Balance.WasteTypes))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.DispositionManager.TodoTypes,
                                                    GetType(TodoTypeDetailsControl),
                                                    NameOf(TodoTypeDetailsControl.tbxTodoTypeText)))
        ' NotePrios is also listed by CrmDmsWindow; here it is read through
        ' Application.CrmDmsManager, not from a CrmDmsManager in this window's DataContext.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.CrmDmsManager.NotePrios,
                                                    Manager.Application.CheckGridEditable(GetType(Api.CrmDms.NotePrios))))
        ' Eleven entries are handed over, six of them from this manager and five from other
        ' managers.
        cdc.ItemsCollection = itemsSourceInfoList
    End Sub

#End Region

End Class
