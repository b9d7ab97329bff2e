' Builds rows of buttons from the predefined addresses of the weighing device that the
' FloorScaleViewModel in DataContext holds, and sends single and double clicks back to that view
' model. The buttons are created on Loaded. Each button carries its address object as DataContext,
' so the click handlers can return it without a lookup.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.StationaryWeighing
Imports System.Windows.Input

Public Class AddressesControl

    Private ReadOnly Property FloorScaleVM() As FloorScaleViewModel
        Get
            Return TryCast(DataContext, FloorScaleViewModel)
        End Get
    End Property

    Private Sub AddressesControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If FloorScaleVM IsNot Nothing Then
            FillAddressBtns()
        End If
    End Sub

    Private Sub FillAddressBtns()
        If FloorScaleVM IsNot Nothing AndAlso FloorScaleVM.WeighingDevice IsNot Nothing Then
            ' Clearing first keeps a repeated Loaded from adding a second set of buttons.
            Me.AddressBtnsHolder.Children.Clear()
            Dim stackpanel As StackPanel = New StackPanel With {.Orientation = Orientation.Horizontal}
            Dim i = 0
            For Each AdrButt As PreDefAddressWD In FloorScaleVM.WeighingDevice.PreDefAddressWDs
                ' Rows hold four buttons. i counts the buttons in the current row. A row panel is
                ' added to the holder when its first button goes in (i = 0), so no empty row
                ' appears. For example, six addresses give a row of four and a row of two.
                If i = 4 Then
                    stackpanel = New StackPanel With {.Orientation = Orientation.Horizontal}
                    i = 0
                End If
                Dim but As Button = New Button With {.DataContext = AdrButt, .Content = AdrButt.DefButCustName, .Style = Me.FindResource("PreDefBtnStyle")}
                AddHandler but.Click, AddressOf AdrBtn_Click
                AddHandler but.MouseDoubleClick, AddressOf AdrBtn_MouseDoubleClick
                stackpanel.Children.Add(but)
                If i = 0 Then
                    Me.AddressBtnsHolder.Children.Add(stackpanel)
                End If
                i += 1
            Next
        End If
    End Sub

    Private Sub AdrBtn_Click(sender As Object, e As RoutedEventArgs)
        If FloorScaleVM IsNot Nothing Then
            Dim btn As Button = DirectCast(sender, Button)
            FloorScaleVM.SelectAddressClick(btn.DataContext)
        End If
    End Sub

    Private Sub AdrBtn_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        If FloorScaleVM IsNot Nothing Then
            Dim btn As Button = DirectCast(sender, Button)
            FloorScaleVM.SelectAddressDoubleClick(btn.DataContext)
        End If
    End Sub

End Class
