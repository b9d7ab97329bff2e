Imports System
Imports Ixtelix
Imports Ixtelix.Data

''' <summary>
''' Scope of a priority; a missing scope reads as Both (0).
''' </summary>
Public Enum PriorityType
  Both = 0
  Note = 1
  Crm = 2
  ''' <summary>For CRM entries and notes alike, the same as Both (024 calls it NoteAndCrm).</summary>
  CRM_Note = Both
End Enum
