Option Explicit On
Option Strict On
Option Infer Off

Imports Ixtelix.Core

#Region "DbConnStringExtension.vb"
''' <summary>
''' Erweiternde Funktionen zu einem ConnectionString in Bezug auf das ausgewählte Provider.
''' </summary>
Public Module DbConnStringExtension

    ''' <summary>
    ''' Verschlüsselt den Password aus einem DB-ConnectionString, in Bezug auf das angegebene Provider.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function WithEncryptedPass(ByRef conString As String, ProviderName As ProviderName) As String

        Dim h As DbConnectionStringHelper = New DbConnectionStringHelper(ProviderName, conString)

        ' Encrypts whatever Password reads, which is "" when the connection string has no password
        ' keyword.
        Dim epass As Byte() = TripleDES.Encrypt(h.Password)

        h.Password = Convert.ToBase64String(epass)

        Return h.ConnectionString

    End Function

    ''' <summary>
    ''' Entschlüsselt den Password aus einem DB-ConnectionString, in Bezug auf das angegebene Provider.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function WithDecryptedPass(conString As String, ProviderName As ProviderName) As String

        Dim h As DbConnectionStringHelper = New DbConnectionStringHelper(ProviderName, conString)

        ' Any failure, including a password that is not Base64, returns "" instead of throwing.
        ' Callers must treat "" as failure.
        Try
            Dim epass As Byte() = Convert.FromBase64String(h.Password)

            h.Password = TripleDES.Decrypt(epass)

        Catch ex As Exception
            Return ""
        End Try

        Return h.ConnectionString

    End Function

End Module
#End Region
