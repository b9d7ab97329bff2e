Imports Ixtelix.DBExpImp.Api

Namespace Global.Ixtelix.Coding

    ' The legacy per-line encryption of old dumps is not reconstructed in this build (its key and
    ' method are hidden in the original library). Reading or writing such lines reports that they
    ' are not supported; dumps are protected with DumpEncryptionContainer instead.

    Friend NotInheritable Class DecryptData

        Private Sub New()
        End Sub

        Public Shared Function DecryptLine(line As String) As String
            Throw New NotSupportedException(GlobalStrings.MsgEncryptedDumpLineCouldNotBeRead)
        End Function

    End Class

    Friend NotInheritable Class EncryptData

        Public Function bh(line As String, flag As Boolean) As String
            Throw New NotSupportedException(GlobalStrings.MsgEncryptedDumpLineCouldNotBeRead)
        End Function

    End Class

End Namespace
