Imports System.Resources

''' <summary>
''' The strings of this part (PricingStrings), read through Manager by the report buttons of
''' PricingWindow (RptButtonsSupport).
''' </summary>
Friend Module ResMngr

    Private ReadOnly s_resMgr As New ResourceManager(GetType(ResMngr).Namespace & ".PricingStrings", GetType(ResMngr).Assembly)

    Public ReadOnly Property Manager As ResourceManager
        Get
            Return s_resMgr
        End Get
    End Property

End Module
