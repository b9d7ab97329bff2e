''' <summary>
''' Describes file encryption for export and import.
''' </summary>
Public NotInheritable Class EncryptionRequest
    ''' <summary>
    ''' Gets or sets the password for whole-file encryption.
    ''' </summary>
    Public Property Password As String
End Class
