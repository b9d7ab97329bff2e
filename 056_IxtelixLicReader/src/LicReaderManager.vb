' STAND-IN: plain replacement for the missing licence reader. The licence
' file format and its key are not in this code base, so this reader accepts no licence file:
' every file reads as InvalidLicenseFile, License stays Nothing and ValidModules stays empty.
' No key, file or setting makes a licence pass it.
Imports System.Collections.Generic

''' <summary>
''' Reads the licence file for one application code.
''' </summary>
Public Class LicReaderManager

    Private _license As License
    Private _validModules As New List(Of LicensedModule)

    ''' <summary>
    ''' The licence read by the last successful ReadLicense; Nothing while none was read.
    ''' </summary>
    Public ReadOnly Property License As License
        Get
            Return _license
        End Get
    End Property

    ''' <summary>
    ''' The modules the licence read grants.
    ''' </summary>
    Public ReadOnly Property ValidModules As List(Of LicensedModule)
        Get
            Return _validModules
        End Get
    End Property

    ''' <summary>
    ''' Reads licPath for the application appCode and version. Callers pass quiet = True when
    ''' another application code is tried after this one.
    ''' </summary>
    Public Function ReadLicense(licPath As String, appCode As String, version As Single, Optional quiet As Boolean = False) As ExecutionMode
        _license = Nothing
        _validModules.Clear()
        Return ExecutionMode.InvalidLicenseFile
    End Function

End Class

''' <summary>
''' A licence as read from its file.
''' </summary>
Public Class License
    ''' <summary>The application code, "3000" disposal, "4000" invoicing.</summary>
    Public Property APPCode As String
End Class

''' <summary>
''' A module that a licence grants; Code is the module number of tblSystemModules.
''' </summary>
Public Class LicensedModule
    Public Property Code As Integer
End Class
