''' <summary>
''' Each value is its own bit, so codes combine with Or. For example, EmptyId Or ContNotFound = 6.
''' Test for Ok by equality, because HasFlag(Ok) is always True since Ok is zero.
''' </summary>
<Flags>
Public Enum ImpErrorCodes
  ''' <summary>Encoding okay, GetBit(0) = False</summary>
  Ok = 0

  ''' <summary>General Error, GetBit(0) = True</summary>
  [Error] = 1

  ''' <summary>Column Id ist empty. GetBit(1) = True</summary>
  EmptyId = 2

  ''' <summary>Cont. not found in Balance</summary>
  ContNotFound = 4

  ''' <summary>No contimport.AvgWeight or contimport.CalcAvg = True</summary>
  CalcAverageWeight = 8

  ''' <summary>Weighing exceeds max gross weight of cont.</summary>
  WeightExceeded = 16

  ''' <summary>tara field is "0.00"</summary>
  ZeroWeight = 32

  ''' <summary>Unknown cont. id</summary>
  ImpUnknownCont = 64

  ''' <summary>Double Weighings of cont.</summary>
  DoubleWeighings = 128

  ''' <summary>Found more than one Cont</summary>
  FoundMoreThanOneCont = 256

  ''' <summary>Record with same Id and time Out has been imported previously</summary>
  AlreadyImported = 512

  ''' <summary>No container: the chip number is empty or all zeros (034 CheckRecord); the same flag as EmptyId.</summary>
  NoCont = EmptyId

  ''' <summary>A NoCont record taken over with the placeholder number XXXXXXXX (system parameter 21); the same flag as ImpUnknownCont.</summary>
  ManualInserted = ImpUnknownCont

  ''' <summary>The record is not written to the database (ImpTempFileRecord.CanInsert); the same flag as Error.</summary>
  CanNotInsert = [Error]
End Enum
