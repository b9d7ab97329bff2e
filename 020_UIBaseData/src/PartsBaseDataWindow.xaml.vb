' Gives the parts base-data window its lookup collections from a PartsManager in DataContext and
' assigns them to cdcParts rather than to a control named cdc. Initialized restores the saved size
' and position and builds the menu Tag. Closing writes size and position back through
' WinStateSaver. Loaded exits early, leaving cdcParts without a list, when DataContext is not a
' PartsManager.
Imports System.ComponentModel
Imports System.Windows
Imports Api.Parts
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Tools
Imports UI.Common

Public Class PartsBaseDataWindow
    Inherits Ixtelix.UserManagement.UI.UMWindowRights

#Region "Get manager"
    Private ReadOnly Property Manager As PartsManager
        Get
            Return TryCast(DataContext, PartsManager)
        End Get
    End Property
#End Region

#Region "Window Closing, initialized and loaded"
    Private Sub PartsBaseDataWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

    Private Sub PartsBaseDataWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
        ' Tag reads "25|" + group caption + "|" + MenuItmBasArtikel.
        Tag = String.Format("25|{0}|{1}", MenuStrings.MenuGrpBasisData, MenuStrings.MenuItmBasArtikel)
    End Sub

    Private Sub PartsBaseDataWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Manager Is Nothing Then Exit Sub

        '------------------------------------------------------------------------
        'Add a ItemsSourceInfoList class for each combobox item source
        '------------------------------------------------------------------------
        Dim itemsSourceInfoList As New List(Of ItemsSourceInfo)
        ' Six of the eight entries pass CheckGridEditable for their entity type: PartGroups,
        ' PartPlaces and the four Object* collections.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PartGroups,
                                                    Manager.Application.CheckGridEditable(GetType(PartGroups))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.PartPlaces,
                                                    Manager.Application.CheckGridEditable(GetType(PartPlaces))))
        ' VeVaCodes names VeVaCodesDetailsControl and its member "txtCode" instead of an
        ' editability flag.
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.VeVaCodes,
                                                    GetType(VeVaCodesDetailsControl),
                                                    NameOf(VeVaCodesDetailsControl.txtCode)))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.ObjectTypes,
                                                    Manager.Application.CheckGridEditable(GetType(ObjectTypes))))
        itemsSourceInfoList.Add((New ItemsSourceInfo(Manager.ObjectItemTypes,
                                                    Manager.Application.CheckGridEditable(GetType(ObjectitemTypes)))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.ObjectIdentifiers,
                                                    Manager.Application.CheckGridEditable(GetType(ObjectIdentifiers))))
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.ObjectUses,
                                                    Manager.Application.CheckGridEditable(GetType(ObjectUses))))
        ' The last entry is not from PartsManager: TBlockToLongs is read from BaseDataManager
        ' through Application. It is paired with B_BlockToLangDetailsControl and its member
        ' "txbLangCode".
        itemsSourceInfoList.Add(New ItemsSourceInfo(Manager.Application.BaseDataManager.TBlockToLongs,
                                                    GetType(B_BlockToLangDetailsControl),
                                                    NameOf(B_BlockToLangDetailsControl.txbLangCode)))
        '----------------------------------------------------------------------
        cdcParts.ItemsCollection = itemsSourceInfoList
    End Sub
#End Region

End Class
