Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Ver- und Entschlüsselt Texte (z.B. Passwörter in der Registry oder in Systemparametern) mit
''' Triple-DES.
''' </summary>
''' <remarks>Schlüssel und IV sind die dieser Code-Basis; Daten, die mit einem anderen Schlüssel
''' verschlüsselt wurden, lassen sich nicht lesen.</remarks>
Public NotInheritable Class TripleDES

    Private Const Passphrase As String = "Ixtelix.Core.TripleDES"
    Private Shared ReadOnly Salt As Byte() = Encoding.UTF8.GetBytes("Ixtelix.Core")

    Private Sub New()
    End Sub

    Public Shared Function Encrypt(text As String) As Byte()
        Using alg As Security.Cryptography.TripleDES = CreateAlgorithm(), ms As New MemoryStream()
            Using cs As New CryptoStream(ms, alg.CreateEncryptor(), CryptoStreamMode.Write)
                Dim data As Byte() = Encoding.UTF8.GetBytes(If(text, ""))
                cs.Write(data, 0, data.Length)
            End Using
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function Decrypt(data As Byte()) As String
        If data Is Nothing Then Throw New ArgumentNullException("data")
        Using alg As Security.Cryptography.TripleDES = CreateAlgorithm(),
              cs As New CryptoStream(New MemoryStream(data), alg.CreateDecryptor(), CryptoStreamMode.Read),
              reader As New StreamReader(cs, Encoding.UTF8)
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Shared Function CreateAlgorithm() As Security.Cryptography.TripleDES
        Dim alg As Security.Cryptography.TripleDES = Security.Cryptography.TripleDES.Create()
        Using kdf As New Rfc2898DeriveBytes(Passphrase, Salt, 1000)
            alg.Key = kdf.GetBytes(24)
            alg.IV = kdf.GetBytes(8)
        End Using
        Return alg
    End Function

End Class
