' Helpers for choosing the weighing device and cash device used on this workstation. The weighing
' device ID is read from a value under a per-user registry key and written back through
' SaveIdToRegisrty. If the stored ID is missing or stale, the user picks a device in a modal
' dialog. UpdateCashDevicePcName binds a cash device to the local machine name after a chain of
' confirmation prompts. It also frees any device previously bound to this machine. ByteToImgSource
' turns raw image bytes into a WPF image.
Imports Api.CashDesk
Imports Ixtelix.Windows.Controls
Imports System.Windows

Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports Microsoft.Win32

Imports UI.Common

Public Module CashDeviceHelper

    ''' <summary>
    ''' Relative to HKEY_CURRENT_USER; both the read and the write use this path.
    ''' </summary>
    Private ReadOnly regKeyName As String = "Software\IXTELIX\Gallanix"

    ''' <summary>
    ''' Returns Guid.Empty if neither the registry nor the dialog yields a device. A device picked
    ''' in the dialog is not saved to the registry here.
    ''' </summary>
    Friend Function InitWeighingDevice(app As Api.Application, regValueName As String) As Guid
        Dim result As Guid

        Dim id = GetIdFromRegistry(regValueName)
        If Not String.IsNullOrWhiteSpace(id) Then
            Dim wd = app.StationaryWeighingManager.WeighingDevices.Find(id)
            If wd IsNot Nothing Then result = wd.Key
        End If


        If result = Guid.Empty Then result = SelectWeighingDevice(app)
        Return result
    End Function

    Private Function GetIdFromRegistry(regValueName As String) As String
        Using regKey = Registry.CurrentUser.OpenSubKey(regKeyName, writable:=False)
            ' A missing key is treated the same as a missing or blank value: an empty string.
            If regKey Is Nothing Then
                Return String.Empty
            End If

            Dim regValue = regKey.GetValue(regValueName)
            If regValue IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CStr(regValue)) Then
                Return CType(regValue, String)
            Else
                Return String.Empty
            End If
        End Using
    End Function

    Private Function SelectWeighingDevice(app As Api.Application) As Guid
        Dim selectItemWin = New SelectObjectWindow() With
        {
            .Title = CashDeskStrings.TitleSelectWeighingDevice,
            .Description = CashDeskStrings.MsgSelectDeviceWinDesc,
            .ItemsSource = app.StationaryWeighingManager.WeighingDevices,
            .SelectedValuePath = "Key"
        }
        selectItemWin.ShowDialog()
        ' Nothing converts to Guid.Empty, which callers see as a cancelled selection.
        If selectItemWin.SelectedItem Is Nothing Then Return Nothing


        ' The cast assumes the dialog returns items from WeighingDevices unchanged.
        Return CType(selectItemWin.SelectedItem, Api.StationaryWeighing.WeighingDevice).Key
    End Function

    Friend Sub SaveIdToRegisrty(id As String, regValueName As String)
        Using regKey = Registry.CurrentUser.CreateSubKey(regKeyName)
            If regKey Is Nothing Then Return
            ' The key, created when missing, is used only for its full name. Registry.SetValue then
            ' writes by path.
            Microsoft.Win32.Registry.SetValue(regKey.Name, regValueName, id, RegistryValueKind.String)
        End Using
    End Sub

    Function SelectCashDevice(app As Api.Application) As Guid
        Dim selectItemWin = New SelectObjectWindow() With
        {
            .Title = CashDeskStrings.CashDeskWindowTitle,
            .Description = CashDeskStrings.SelectCashDevice,
            .ItemsSource = app.CashDeskManager.CashDevices,
            .SelectedValuePath = "Key"
        }
        selectItemWin.ShowDialog()

        ' A closed dialog with no selection yields Guid.Empty.
        If selectItemWin.SelectedItem Is Nothing Then Return Nothing


        Return CType(selectItemWin.SelectedItem, CashDevice).Key
    End Function


    ''' <summary>
    ''' Returns True without asking when the device is unassigned or already bound to this machine
    ''' name, compared case-sensitively. Otherwise the user must confirm taking it over from the
    ''' other PC.
    ''' </summary>
    Private Function CanChangePcForCashDevice(ByVal newCashDev As CashDevice) As Boolean
        If newCashDev Is Nothing Then
            Return False
        End If

        If String.IsNullOrWhiteSpace(newCashDev.UsedOnDevice) OrElse String.Equals(newCashDev.UsedOnDevice, Environment.MachineName) Then
            Return True
        Else
            Dim dlgResult = MessageBox.Show(String.Format(CashDeskStrings.MsgQstChangeCashDevPc, newCashDev, newCashDev.UsedOnDevice), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Warning)
            If dlgResult = MessageBoxResult.Yes Then
                Return True
            Else
                Return False
            End If
        End If
    End Function




    ''' <summary>
    ''' All prompts run before anything changes. Declining any one returns False with no flags set
    ''' and nothing saved. Only after every confirmation is the old device's process cancelled.
    ''' </summary>
    Public Function UpdateCashDevicePcName(ByVal newCashDev As CashDevice, ByVal oldCashDev As CashDevice) As Boolean
        If newCashDev Is Nothing Then Return False
        If Not CanChangePcForCashDevice(newCashDev) Then Return False
        Dim oldBusy = oldCashDev IsNot Nothing AndAlso oldCashDev.IsBusy
        If oldBusy AndAlso Not ConfirmAbortOnBusyDevice(oldCashDev) Then Return False
        If Not CancelProcessOnBusyDevice(newCashDev) Then Return False
        If oldBusy Then oldCashDev.CancelProcess = True


        ' Clears every device currently bound to this machine, so afterwards only newCashDev
        ' carries this machine name.
        For Each device As CashDevice In newCashDev.Manager.CashDevices.Where(Function(dev) String.Equals(dev.UsedOnDevice, Environment.MachineName))
            device.UsedOnDevice = String.Empty
            device.Save(False)
        Next

        newCashDev.UsedOnDevice = Environment.MachineName
        newCashDev.Save(False)
        Return True
    End Function

    ''' <summary>
    ''' A null device fails. An idle device passes without a prompt. A busy device is flagged to
    ''' cancel only if the user agrees.
    ''' </summary>
    Private Function CancelProcessOnBusyDevice(ByVal cashDevice As CashDevice) As Boolean

        If cashDevice Is Nothing Then Return False

        If cashDevice.IsBusy Then
            Dim dlgResult = MessageBox.Show(String.Format(CashDeskStrings.MsgQstNotFinishedProccess, cashDevice), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Warning)
            If dlgResult = MessageBoxResult.Yes Then

                cashDevice.CancelProcess = True
                Return True
            Else
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Unlike CancelProcessOnBusyDevice, this only asks; the caller sets CancelProcess later.
    ''' </summary>
    Private Function ConfirmAbortOnBusyDevice(ByVal cashDevice As CashDevice) As Boolean
        Dim dlgResult = MessageBox.Show(String.Format(CashDeskStrings.MsgQstNotFinishedProccess, cashDevice), CashDeskStrings.CashDeskWindowTitle, MessageBoxButton.YesNo, MessageBoxImage.Warning)
        Return dlgResult = MessageBoxResult.Yes
    End Function

    Friend Function ByteToImgSource(ByVal imageData As Byte()) As ImageSource
        If imageData Is Nothing Then Return Nothing

        Dim bmpImg = New BitmapImage()
        ' The stream is not disposed because BitmapImage, with its default cache option, may still
        ' read StreamSource after EndInit.
        Dim mStream = New IO.MemoryStream(imageData)
        bmpImg.BeginInit()
        bmpImg.StreamSource = mStream
        bmpImg.EndInit()
        Return bmpImg
    End Function

End Module
