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

''' <summary>
''' The names 069's variable editor (ReportManagerControl) uses for ParType values: the list types
''' keep their items in the list editor, the single-value types their table in the details editor.
''' </summary>
Public Enum ParameterTypeEnum
  ''' <summary>A list entered by hand: ParType.ManualComboBox.</summary>
  ManualStaticList = ParType.ManualComboBox
  ''' <summary>The list's Chk variant: ParType.ChkManualComboBox.</summary>
  AdoDictionary = ParType.ChkManualComboBox
  ''' <summary>One value picked from a table: ParType.TableComboBox.</summary>
  ManualValue = ParType.TableComboBox
  ''' <summary>Its Chk variant: ParType.ChkTableComboBox.</summary>
  AdoValue = ParType.ChkTableComboBox
End Enum
