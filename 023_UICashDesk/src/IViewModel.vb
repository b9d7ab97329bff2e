' Defines what a cash desk view model must provide: a device row, its predefined part groups and
' parts, part selection handlers, and a number generator with a reset command.
Imports Api.CashDesk
Imports Api.Parts
Imports Ixtelix.Data

Public Interface IViewModel

    ReadOnly Property Device As IDataRowObject
    ReadOnly Property PreDefPartsGroups As ObjectModel.ObservableCollection(Of PreDefPartsGroup)
    ReadOnly Property DevicePreDefParts As IDataTableObject

    Sub SetSortNbr(obj As Object)
    Sub ResetPreDefPartsGroups()
    Function CheckPreDefPart() As Boolean
    Sub SelectGroup(toSelect As PreDefPartsGroup)
    Sub SelectPart(obj As Object)
    Sub SelectPartDoubleClick(obj As Object)

    ''' <summary>
    ''' NbrStart and NbrEnd bound the generator, and NbrActual is read-only here, so callers cannot
    ''' set it directly.
    ''' </summary>
    Property NbrStart As Integer
    Property NbrEnd As Integer
    ReadOnly Property NbrActual As Integer
    ReadOnly Property NbrGenBtnText As String
    Property IsNbrGenDisabled As Boolean
    ReadOnly Property ResetNbrGenCommand As System.Windows.Input.ICommand

End Interface
