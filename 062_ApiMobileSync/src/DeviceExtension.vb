' Builds the per-device folder layout under a root path. For every device with monitoring switched
' on, it makes sure a device folder exists with an input subfolder and an output subfolder. The
' root itself is created only when the caller asks for it. The folder names come from shared
' read-only fields that other code also reads.
Imports System.IO
Imports Api.TechnicalData

Friend Module DeviceExtension
    Public Const RootPathParamIntrnlCode As Integer = 137
    Public ReadOnly InputFolderName As String = MobileSyncStrings.ConstInputFolderName
    Public ReadOnly OutputFolderName As String = MobileSyncStrings.ConstOutputFolderName
    Public ReadOnly ArchiveFolderName As String = MobileSyncStrings.ConstArchiveFolderName
    Public ReadOnly TempRootFolderName As String = MobileSyncStrings.ConstTempRootFolderName

    Public Sub CreateDeviceFolders(devices As Devices, rootFolderPath As String, createRoot As Boolean)
        ' A null, empty or whitespace root ends the call with nothing created.
        If String.IsNullOrWhiteSpace(rootFolderPath) Then Exit Sub

        If createRoot AndAlso Not Directory.Exists(rootFolderPath) Then
            Directory.CreateDirectory(rootFolderPath)
        End If

        ' Devices with monitoring switched off are skipped, so their folders are neither created
        ' nor removed.
        For Each device In devices.Where(Function(itm) itm.ActivateMonitoring)
            Dim deviceDir = Path.Combine(rootFolderPath, device.DeviceName)
            Dim inputDir = Path.Combine(deviceDir, InputFolderName)
            Dim outputDir = Path.Combine(deviceDir, OutputFolderName)

            ' A new device folder gets both subfolders at once. An existing one is checked
            ' subfolder by subfolder, so a missing input or output folder is added without
            ' touching the rest.
            If Not Directory.Exists(deviceDir) Then
                Directory.CreateDirectory(deviceDir)
                Directory.CreateDirectory(inputDir)
                Directory.CreateDirectory(outputDir)
            Else

                If Not Directory.Exists(inputDir) Then
                    Directory.CreateDirectory(inputDir)
                End If

                If Not Directory.Exists(outputDir) Then
                    Directory.CreateDirectory(outputDir)
                End If
            End If
        Next
    End Sub
End Module
