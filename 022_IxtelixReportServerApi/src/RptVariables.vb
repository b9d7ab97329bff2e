''' <summary>
''' Lists report variable names as enum members without explicit values, so each takes its position:
''' ActAdr is 0 and PriceList, the last of 54, is 53. Inserting a member anywhere but the end
''' changes the number of every later member.
''' </summary>
Public Enum RptVariables
  ActAdr
  ActByNbr
  ActCar
  ActCashJournalKey
  ActContact
  ActDocument
  ActDriver
  ActEmployee
  ActInvNumber
  ActInvRunNumber
  ActJournalizedNumber
  ActObjectNumber
  ActPartnumber
  ActProtocolKey
  ActTour
  ActualDate
  ActUser
  ActUserLogin
  ActWeighingKey
  BeginActualWeek
  BeginActualYear
  BeginDateBY
  BeginDateCompany
  BeginDateLast30Days
  BeginDateLast7Days
  BeginLastMonth
  BeginLastQuarter
  BeginLastSem
  BeginLastTrim
  BeginLastWeek
  BegMonth
  BegQtr
  BegSem
  BegTrim
  CompanyNr
  Debug
  EndActualWeek
  EndActualYear
  EndDateBY
  EndDateCompany
  EndLastMonth
  EndLastQuarter
  EndLastSem
  EndLastTrim
  EndLastWeek
  EndMonth
  EndQtr
  EndSem
  EndTrim
  Language
  SingleDoc
  Yesterday
  InvDocTypeKey
  PriceList
End Enum
