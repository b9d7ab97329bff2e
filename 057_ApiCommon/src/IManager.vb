''' <summary>
''' Context members that a manager shares with every other manager.
''' </summary>
Public Interface IManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

End Interface
