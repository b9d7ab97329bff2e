Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

''' <summary>
''' The address buttons of a device (the kiosk of 043): button N shows DefCustButNName of Device
''' and carries DefCustButN (the address key) in its Tag, which SelectDefAddressCommand gets.
''' </summary>
Partial Public Class DefaultAddressesControl

    Public Shared ReadOnly DeviceProperty As DependencyProperty = DependencyProperty.Register(
        "Device", GetType(Object), GetType(DefaultAddressesControl))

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
            buttons(i - 1).SetBinding(FrameworkElement.TagProperty, New Binding($"Device.DefCustBut{i}") With {.Source = Me})
        Next
    End Sub

End Class
