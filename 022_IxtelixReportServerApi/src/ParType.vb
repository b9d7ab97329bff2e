''' <summary>
''' Types 7 to 10 are the Chk variants of types 2 to 5, and this library treats each pair alike.
''' </summary>
Public Enum ParType
  None = 0
  Variable = 1
  ManualComboBox = 2
  TableComboBox = 3
  Textbox = 4
  Datepicker = 5
  Checkbox = 6
  ChkManualComboBox = 7
  ChkTableComboBox = 8
  ChkTextbox = 9
  ChkDatepicker = 10
End Enum
