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
    ''' True when one of the weighings has the check sum of the import record.
    ''' </summary>
    <Extension()>
    Friend Function IsImpRecExists(wasteDatas As List(Of WasteData), impRecord As ImpTempFileRecord) As Boolean
        If wasteDatas Is Nothing OrElse impRecord Is Nothing Then Return False
        Dim checkSum As String = impRecord.CreateCheckSum()
        Return wasteDatas.Any(Function(wd) String.Equals(wd.CheckSum, checkSum))
    End Function

End Module
