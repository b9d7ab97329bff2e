' Builds a two-level picker with one image button per predefined parts group and, below it, the
' chosen group's parts as text buttons in rows of three. All data comes from the IViewModel in
' DataContext, and each method returns early when there is none. On load the first group is
' selected and its parts are shown. Clicking a group redraws the parts and reports the selection,
' and part clicks or double-clicks pass the part object to the view model.
Imports System.Windows
Imports System.Windows.Controls
Imports Ixtelix.Windows.Controls.Core
Imports UI.Common

Public Class PartsControl

    Private ReadOnly Property ViewModel As IViewModel
        Get
            Return TryCast(DataContext, IViewModel)
        End Get
    End Property

    Private Sub FillGroups()
        If ViewModel Is Nothing Then Return

        Me.GroupBtnsHolder.Children.Clear()
        Dim i As Integer = 0
        For Each grp As PreDefPartsGroup In ViewModel.PreDefPartsGroups
            ' Only the first group is marked as selected here; the Loaded handler fills that
            ' group's parts separately.
            If i = 0 Then ViewModel.SelectGroup(grp)
            i += 1

            Dim itm As New ImageButton With {
            .DataContext = grp,
            .Text = If(String.IsNullOrWhiteSpace(grp.GroupName), "Keine Gruppierung", grp.GroupName),
                .ImageSource = CashDeviceHelper.ByteToImgSource(grp.PartGrpPic),
                .Style = CType(FindResource("PartGroupBtnStyle"), Style)
            }
            AddHandler itm.Click, AddressOf GroupBtn_Click
            GroupBtnsHolder.Children.Add(itm)
        Next
    End Sub

    Private Sub GroupBtn_Click(sender As Object, e As Windows.RoutedEventArgs)
        If ViewModel Is Nothing Then Return

        ' The clicked button carries its group as DataContext, and the parts are redrawn before
        ' the view model is told of the new selection.
        Dim grp = TryCast(CType(sender, Controls.Button).DataContext, PreDefPartsGroup)
        If grp IsNot Nothing Then
            FillParts(grp.PreDefPartsList)
            ViewModel.SelectGroup(grp)
        End If
    End Sub

    Private Sub FillParts(ByVal parts As Ixtelix.Data.IDataTableObject)
        Me.PartsBtnsHolder.Children.Clear()
        Dim i As Integer = 0
        Dim stkParts As New StackPanel With {.Orientation = Orientation.Horizontal}
        For Each prt In parts
            ' Rows hold three buttons: with seven parts, i runs 0, 1, 2 for the first row and
            ' resets at the fourth part, so the seventh part sits alone in a third row.
            If i = 3 Then
                stkParts = New StackPanel With {.Orientation = Orientation.Horizontal}
                i = 0
            End If
            Dim itm As New Controls.Button With {
                .DataContext = prt,
                .Content = prt.ToString,
                .Style = CType(FindResource("PreDefBtnStyle"), Style)
            }
            AddHandler itm.Click, AddressOf PartBtn_Click
            AddHandler itm.MouseDoubleClick, AddressOf PartBtn_MouseDoubleClick

            stkParts.Children.Add(itm)
            ' A row panel is attached to the holder as soon as it gets its first button, so a
            ' partial last row is still shown.
            If i = 0 Then
                PartsBtnsHolder.Children.Add(stkParts)
            End If
            i += 1
        Next
    End Sub

    Private Sub PartBtn_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
        If ViewModel Is Nothing Then Return

        With CType(sender, Controls.Button)
            ViewModel.SelectPartDoubleClick(.DataContext)
        End With
    End Sub

    Private Sub PartBtn_Click(sender As Object, e As Windows.RoutedEventArgs)
        If ViewModel Is Nothing Then Return

        With CType(sender, Controls.Button)
            ViewModel.SelectPart(.DataContext)
        End With
    End Sub

    Private Sub TempPartsControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        If ViewModel Is Nothing Then Return

        FillGroups()
        ' With no groups there is no list to show, so any leftover part buttons are cleared
        ' instead.
        If ViewModel.PreDefPartsGroups.Count = 0 Then
            PartsBtnsHolder.Children.Clear()
        Else
            FillParts(ViewModel.PreDefPartsGroups(0).PreDefPartsList)
        End If
    End Sub

End Class
