Imports Microsoft.Win32

''' <summary>
''' Reads the identity of this computer from the Windows registry for the sign-on audit.
''' </summary>
Friend Module RegistryAccessHelper

    Private Const constCryptographyKeyPath As String = "SOFTWARE\Microsoft\Cryptography"
    Private Const constMachineGuidValueName As String = "MachineGuid"

    ''' <summary>
    ''' The machine id Windows keeps under HKEY_LOCAL_MACHINE (64-bit view, also from a 32-bit
    ''' process); an empty string when the key or value is absent.
    ''' </summary>
    Public Function GetDeviceIdFromRegistry() As String
        Using baseKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry64),
              key As RegistryKey = baseKey.OpenSubKey(constCryptographyKeyPath)
            If key Is Nothing Then Return ""
            Return CStr(key.GetValue(constMachineGuidValueName, ""))
        End Using
    End Function

End Module
