Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Input

''' <summary>
''' The address buttons of a device (the kiosk of 043): button N shows DefCustButNName of Device
''' and hands DefCustButN (the address key) to SelectDefAddressCommand.
''' </summary>
Partial Public Class DefaultAddressesControl

    Public Shared ReadOnly SelectDefAddressCommandProperty As DependencyProperty = DependencyProperty.Register(
        "SelectDefAddressCommand", GetType(ICommand), GetType(DefaultAddressesControl))
    Public Shared ReadOnly DeviceProperty As DependencyProperty = DependencyProperty.Register(
        "Device", GetType(Object), GetType(DefaultAddressesControl))

    Public Property SelectDefAddressCommand As ICommand
        Get
            Return CType(GetValue(SelectDefAddressCommandProperty), ICommand)
        End Get
        Set(value As ICommand)
            SetValue(SelectDefAddressCommandProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' The device with DefCustBut1..10 and DefCustBut1Name..10Name.
    ''' </summary>
    Public Property Device As Object
        Get
            Return GetValue(DeviceProperty)
        End Get
        Set(value As Object)
            SetValue(DeviceProperty, value)
        End Set
    End Property

    Private Sub DefaultAddressesControl_ButtonsInitialized(sender As Object, e As EventArgs) Handles Me.Initialized
        Dim buttons As Button() = {btnDefAdr1, btnDefAdr2, btnDefAdr3, btnDefAdr4, btnDefAdr5, btnDefAdr6, btnDefAdr7, btnDefAdr8, btnDefAdr9, btnDefAdr10}
        For i As Integer = 1 To buttons.Length
            buttons(i - 1).SetBinding(ContentControl.ContentProperty, New Binding($"Device.DefCustBut{i}Name") With {.Source = Me})
            buttons(i - 1).SetBinding(Button.CommandParameterProperty, New Binding($"Device.DefCustBut{i}") With {.Source = Me})
            buttons(i - 1).SetBinding(Button.CommandProperty, New Binding(NameOf(SelectDefAddressCommand)) With {.Source = Me})
        Next
    End Sub

End Class
