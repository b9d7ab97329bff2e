''' <summary>
''' Status des Rechnungslaufes.
''' </summary>
Public Enum InvRunStatus

    ''' <summary>
    ''' Status offen. Rechnungslauf kann bearbeitet werden.
    ''' </summary>
    <ComponentModel.Description("Offen")>
    Open = 0

    ''' <summary>
    ''' Status abgeschlossen. Rechnungslauf kann nicht mehr bearbeitet werden.
    ''' </summary>
    <ComponentModel.Description("Abgeschlossen")>
    Closed = 1

End Enum
