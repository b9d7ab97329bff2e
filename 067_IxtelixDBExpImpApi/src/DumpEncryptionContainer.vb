Imports System.IO
Imports System.Security.Cryptography
Imports System.Threading
Imports Ixtelix.DBExpImp.Api

Namespace Global.Ixtelix.Coding

    ''' <summary>
    ''' Password-based encryption of a whole dump archive, written on the framework's own
    ''' cryptography: PBKDF2 (SHA-256) derives an AES-256 key and an HMAC-SHA-256 key from the
    ''' password and a random salt; the archive is encrypted with AES-CBC and the MAC covers the
    ''' header and the cipher text. The layout is this code base's own, so containers written by
    ''' other builds of the program cannot be read.
    ''' Layout: signature, version, cipher id, KDF id, MAC id, iterations, salt length and salt,
    ''' IV length and IV, cipher text length, cipher text, MAC.
    ''' </summary>
    Friend NotInheritable Class DumpEncryptionContainer

        ''' <summary>
        ''' Eight ASCII bytes that open every container; IsEncryptedFile looks only at these.
        ''' </summary>
        Private Shared ReadOnly Signature As Byte() = Text.Encoding.ASCII.GetBytes("IXDMPENC")
        ''' <summary>
        ''' These four id bytes are written in this order after the signature, and DecryptToZipFile
        ''' rejects any other value in each position.
        ''' </summary>
        Private Const Version As Byte = 1
        Private Const AesCbcAlgorithm As Byte = 1
        Private Const Pbkdf2Sha256Algorithm As Byte = 1
        Private Const HmacSha256Algorithm As Byte = 1
        ''' <summary>
        ''' Written into the header, and decryption uses the stored count, so changing it affects
        ''' only newly written containers.
        ''' </summary>
        Private Const Iterations As Integer = 100000
        ''' <summary>
        ''' Decryption insists on exactly these salt and IV lengths. 16 is the AES block size, and
        ''' 32 is the HMAC-SHA-256 output size.
        ''' </summary>
        Private Const SaltLength As Integer = 16
        Private Const IvLength As Integer = 16
        Private Const MacLength As Integer = 32

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Returns False for a blank path, a missing file, or a file shorter than the signature.
        ''' </summary>
        Public Shared Function IsEncryptedFile(filePath As String) As Boolean
            If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then Return False
            Using stream As New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                Dim start(Signature.Length - 1) As Byte
                Return stream.Read(start, 0, start.Length) = start.Length AndAlso start.SequenceEqual(Signature)
            End Using
        End Function

        ''' <summary>
        ''' Order of steps: fresh salt, then key derivation, header, AES-CBC cipher text, and
        ''' finally a MAC over everything written so far, appended as the last 32 bytes.
        ''' </summary>
        Public Shared Sub EncryptZipFile(zipFilePath As String, encryptedFilePath As String, password As String, ct As CancellationToken)
            If String.IsNullOrEmpty(password) Then Throw New InvalidOperationException(GlobalStrings.ErrEncryptionPasswordIsEmpty)
            Dim salt = RandomBytes(SaltLength)
            Dim keys = DeriveKeys(password, salt, Iterations)

            ' Opened with ReadWrite because ComputeMac reads the whole file back from position 0
            ' once the cipher text is written.
            Using aes As Aes = CreateAes(keys), output As New FileStream(encryptedFilePath, FileMode.Create, FileAccess.ReadWrite)
                aes.GenerateIV()
                Dim plainLength = New FileInfo(zipFilePath).Length
                ' leaveOpen True keeps output open when the BinaryWriter is disposed. Iterations
                ' is stored as 4 bytes and the cipher length as 8 bytes.
                Using writer As New BinaryWriter(output, Text.Encoding.ASCII, True)
                    writer.Write(Signature)
                    writer.Write({Version, AesCbcAlgorithm, Pbkdf2Sha256Algorithm, HmacSha256Algorithm})
                    writer.Write(Iterations)
                    writer.Write(CByte(salt.Length)) : writer.Write(salt)
                    ' The salt and IV are each preceded by one length byte. The cipher length is
                    ' computed from the zip size before encrypting, e.g. 100 bytes gives (6+1)*16
                    ' = 112, and 96 bytes also gives 112 because a whole padding block is added.
                    writer.Write(CByte(aes.IV.Length)) : writer.Write(aes.IV)
                    ' PKCS7 padding always adds 1 to 16 bytes.
                    writer.Write((plainLength \ 16 + 1) * 16)
                End Using
                ' Disposing the CryptoStream writes the final padded block but leaves output open.
                ' The MAC must be computed after this Using ends, or the last block would be
                ' missing.
                Using input As New FileStream(zipFilePath, FileMode.Open, FileAccess.Read),
                      crypto As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write, True)
                    CopyStream(input, crypto, input.Length, ct)
                End Using
                ' output.Length at this point is header plus cipher text, which is the same range
                ' DecryptToZipFile authenticates.
                Dim mac = ComputeMac(keys, output, output.Length)
                output.Write(mac, 0, mac.Length)
            End Using
        End Sub

        ''' <summary>
        ''' The header is validated, then the total length is checked, then the MAC is verified
        ''' before anything is decrypted. The zip file is created only after authentication
        ''' succeeds.
        ''' </summary>
        Public Shared Sub DecryptToZipFile(encryptedFilePath As String, zipFilePath As String, password As String, ct As CancellationToken)
            If String.IsNullOrEmpty(password) Then Throw New InvalidOperationException(GlobalStrings.ErrEncryptionPasswordIsEmpty)
            If Not File.Exists(encryptedFilePath) Then Throw New FileNotFoundException(GlobalStrings.ErrEncryptedDumpNotFound, encryptedFilePath)

            Using input As New FileStream(encryptedFilePath, FileMode.Open, FileAccess.Read, FileShare.Read),
                  reader As New BinaryReader(input, Text.Encoding.ASCII, True)
                Try
                    If Not reader.ReadBytes(Signature.Length).SequenceEqual(Signature) Then Throw New DumpFormatException(GlobalStrings.ErrDumpContainerSignatureInvalid)
                    Dim ids = reader.ReadBytes(4)
                    If ids(0) <> Version Then Throw New DumpFormatException(GlobalStrings.ErrDumpContainerVersionUnsupported)
                    If ids(1) <> AesCbcAlgorithm Then Throw New DumpFormatException(GlobalStrings.ErrEncryptionAlgorithmUnsupported)
                    If ids(2) <> Pbkdf2Sha256Algorithm Then Throw New DumpFormatException(GlobalStrings.ErrKdfAlgorithmUnsupported)
                    If ids(3) <> HmacSha256Algorithm Then Throw New DumpFormatException(GlobalStrings.ErrMacAlgorithmUnsupported)
                    Dim iterationCount = reader.ReadInt32()
                    If iterationCount <= 0 Then Throw New DumpFormatException(GlobalStrings.ErrPbkdf2IterationsInvalid)
                    ' One length byte is read, then that many bytes. ReadBytes returns fewer bytes
                    ' at end of stream, so a truncated file fails the length check.
                    Dim salt = reader.ReadBytes(reader.ReadByte())
                    If salt.Length <> SaltLength Then Throw New DumpFormatException(GlobalStrings.ErrSaltLengthInvalid)
                    Dim iv = reader.ReadBytes(reader.ReadByte())
                    If iv.Length <> IvLength Then Throw New DumpFormatException(GlobalStrings.ErrIvLengthInvalid)
                    Dim cipherLength = reader.ReadInt64()
                    ' CBC with PKCS7 always yields a positive whole number of 16-byte blocks.
                    If cipherLength <= 0 OrElse cipherLength Mod 16 <> 0 Then Throw New DumpFormatException(GlobalStrings.ErrCipherTextLengthInvalid)
                    Dim cipherStart = input.Position
                    ' The sizes must add up exactly to the file length, so extra or missing bytes
                    ' are rejected before the costly key derivation.
                    If cipherStart + cipherLength + MacLength <> input.Length Then Throw New DumpFormatException(GlobalStrings.ErrDumpContainerLengthInvalid)

                    ' Uses the stored iteration count. A wrong password yields a different MAC
                    ' key, so it surfaces as the authentication failure below.
                    Dim keys = DeriveKeys(password, salt, iterationCount)
                    input.Position = 0
                    Dim expectedMac = ComputeMac(keys, input, cipherStart + cipherLength)
                    input.Position = cipherStart + cipherLength
                    ' Seeking past the cipher text reads the trailing 32 bytes, which are compared
                    ' without an early exit.
                    If Not FixedTimeEquals(expectedMac, reader.ReadBytes(MacLength)) Then Throw New CryptographicException(GlobalStrings.ErrDumpAuthenticationFailed)

                    ' The decryptor strips the padding when the CryptoStream is disposed at the
                    ' end of this Using.
                    input.Position = cipherStart
                    Using aes As Aes = CreateAes(keys)
                        aes.IV = iv
                        Using output As New FileStream(zipFilePath, FileMode.Create, FileAccess.Write),
                              crypto As New CryptoStream(output, aes.CreateDecryptor(), CryptoStreamMode.Write)
                            CopyStream(input, crypto, cipherLength, ct)
                        End Using
                    End Using
                Catch ex As EndOfStreamException
                    ' Covers short reads anywhere in the try block, including those thrown by
                    ' ComputeMac and CopyStream.
                    Throw New DumpFormatException(GlobalStrings.ErrEncryptedDumpContainerIncomplete)
                End Try
            End Using
        End Sub

        ''' <summary>
        ''' 64 bytes: the first half is the AES key, the second the MAC key.
        ''' </summary>
        Private Shared Function DeriveKeys(password As String, salt As Byte(), iterationCount As Integer) As Byte()
            ' 64 bytes derived from PBKDF2 with SHA-256 at the given iteration count. The same
            ' password and salt always give the same keys.
            Using kdf As New Rfc2898DeriveBytes(password, salt, iterationCount, HashAlgorithmName.SHA256)
                Return kdf.GetBytes(64)
            End Using
        End Function

        ''' <summary>
        ''' Sets only the mode, padding and key. The caller supplies the IV: GenerateIV when
        ''' encrypting, the stored IV when decrypting.
        ''' </summary>
        Private Shared Function CreateAes(keys As Byte()) As Aes
            Dim aes = System.Security.Cryptography.Aes.Create()
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.Key = keys.Take(32).ToArray()
            Return aes
        End Function

        ''' <summary>
        ''' Rewinds the stream itself, so the MAC always covers bytes 0 to length-1 with the second
        ''' 32-byte half of the keys. It throws EndOfStreamException if the stream ends early.
        ''' </summary>
        Private Shared Function ComputeMac(keys As Byte(), stream As Stream, length As Long) As Byte()
            Using hmac As New HMACSHA256(keys.Skip(32).ToArray())
                stream.Position = 0
                Dim buffer(81919) As Byte
                Dim remaining = length
                While remaining > 0
                    Dim read = stream.Read(buffer, 0, CInt(Math.Min(buffer.Length, remaining)))
                    If read = 0 Then Throw New EndOfStreamException()
                    hmac.TransformBlock(buffer, 0, read, Nothing, 0)
                    remaining -= read
                End While
                ' A zero-length final block completes the hash, so Hash is valid afterwards.
                hmac.TransformFinalBlock(buffer, 0, 0)
                Return hmac.Hash
            End Using
        End Function

        ''' <summary>
        ''' Copies exactly length bytes in 81920-byte chunks and checks for cancellation before each
        ''' chunk. A cancelled call leaves whatever was already written in the output.
        ''' </summary>
        Private Shared Sub CopyStream(input As Stream, output As Stream, length As Long, ct As CancellationToken)
            Dim buffer(81919) As Byte
            Dim remaining = length
            While remaining > 0
                ct.ThrowIfCancellationRequested()
                Dim read = input.Read(buffer, 0, CInt(Math.Min(buffer.Length, remaining)))
                If read = 0 Then Throw New EndOfStreamException()
                output.Write(buffer, 0, read)
                remaining -= read
            End While
        End Sub

        ''' <summary>
        ''' Differences are OR-ed over all bytes, so the loop runs the full length no matter where
        ''' the first mismatch is.
        ''' </summary>
        Private Shared Function FixedTimeEquals(a As Byte(), b As Byte()) As Boolean
            If a.Length <> b.Length Then Return False
            Dim diff = 0
            For i = 0 To a.Length - 1
                diff = diff Or (CInt(a(i)) Xor CInt(b(i)))
            Next
            Return diff = 0
        End Function

        ''' <summary>
        ''' Salt bytes come from the cryptographic RandomNumberGenerator.
        ''' </summary>
        Private Shared Function RandomBytes(count As Integer) As Byte()
            Dim bytes(count - 1) As Byte
            Using rng = RandomNumberGenerator.Create()
                rng.GetBytes(bytes)
            End Using
            Return bytes
        End Function

    End Class

End Namespace
