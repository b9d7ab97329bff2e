Imports System.Runtime.CompilerServices
Imports Api.Balance

''' <summary>
''' The internal codes of the system parameters the import reads (see AppSettingsHelper).
''' </summary>
Friend Enum SysParam
    TransferUnknownContainersToDB = 21
    TimeLimitForDoubleWeighingsInMinutes = 24
    ConsiderZeroWeightAsEmptying = 25
    MaxWeight = 28
    NameForReadTargoFile = 30
    FolderPath4LogFiles = 34
    CreateCopyOfFilePerImport = 76
    FolderPath4FileCopies = 77
End Enum

Friend Module ImportExtensions

    ''' <summary>
    ''' Removes the spaces from every field of a split line, in place.
    ''' </summary>
    <Extension()>
    Friend Sub RemoveSpaces(fields As String())
        If fields Is Nothing Then Return
        For i As Integer = 0 To fields.Length - 1
            If fields(i) IsNot Nothing Then fields(i) = fields(i).Replace(" ", "")
        Next
    End Sub

    ''' <summary>
    ''' True when one of the weighings has the check sum of the import record.
    ''' </summary>
    <Extension()>
    Friend Function IsImpRecExists(wasteDatas As List(Of WasteData), impRecord As ImpTempFileRecord) As Boolean
        If wasteDatas Is Nothing OrElse impRecord Is Nothing Then Return False
        Dim checkSum As String = impRecord.CreateCheckSum()
        Return wasteDatas.Any(Function(wd) String.Equals(wd.CheckSum, checkSum))
    End Function

End Module
