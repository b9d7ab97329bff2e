' Declares the invoicing data contract: a read-only Application, settable CurrentUser, CompanyNr
' and FinYearNr, and fourteen tables, each returned as an IDataTableObject. Every table appears
' twice, once as a plain property and once as an Nld property that takes a Boolean noLoadData
' argument, so an implementer must supply both forms for each table. The interface sets no call
' order and does not say when the three context values are read, which is left to the
' implementation.
Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Description comes from System.ComponentModel, so its German summary is metadata that reflection
''' and designers can read, and it has no effect on behaviour.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IInvoiceManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer
    
    ReadOnly Property PrintDefsUsers As IDataTableObject
    ''' <summary>
    ''' Nld members are parameterized read-only properties, called as PrintDefsUsersNld(True) rather
    ''' than as methods.
    ''' </summary>
    ReadOnly Property PrintDefsUsersNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Deductions As IDataTableObject
    ReadOnly Property DeductionsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DeliverTypes As IDataTableObject
    ReadOnly Property DeliverTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocDetails As IDataTableObject
    ReadOnly Property DocDetailsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocHdrs As IDataTableObject
    ReadOnly Property DocHdrsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocParams As IDataTableObject
    ReadOnly Property DocParamsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocSources As IDataTableObject
    ReadOnly Property DocSourcesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocTypes As IDataTableObject
    ReadOnly Property DocTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property InvAdditions As IDataTableObject
    ReadOnly Property InvAdditionsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PrinterDefNames As IDataTableObject
    ReadOnly Property PrinterDefNamesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocDetailHists As IDataTableObject
    ReadOnly Property DocDetailHistsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocHdrHists As IDataTableObject
    ReadOnly Property DocHdrHistsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property InvoiceRuns As IDataTableObject
    ReadOnly Property InvoiceRunsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property DocInvNumberings As IDataTableObject
    ReadOnly Property DocInvNumberingsNld(noLoadData As Boolean) As IDataTableObject

End Interface
