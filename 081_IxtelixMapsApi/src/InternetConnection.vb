' Reports whether the machine has an Internet connection by calling the Windows
' InternetGetConnectedState function, discarding its flags output.
Imports System.Runtime.InteropServices

Class InternetConnection
    <DllImport("wininet.dll")>
    Private Shared Function InternetGetConnectedState(<Out> ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    End Function

    Friend Shared Function IsConnectedToInternet() As Boolean
        Dim Desc As Integer
        Return InternetGetConnectedState(Desc, 0)
    End Function
End Class
