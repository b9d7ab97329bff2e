Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Gives callers the application, the current user, company and financial year, and the financial
''' base tables. These are countries, currencies, internal banks and their types, payment terms,
''' taxes, accounts, account types and payment types. Each one also has an overload taking
''' noLoadData.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IFinancialManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    ''' <summary>
    ''' Banks has only the parameterless form; it is the one table here with no noLoadData overload.
    ''' </summary>
    ReadOnly Property Banks As IDataTableObject

    ''' <summary>
    ''' As in IDispositionManager, the noLoadData form is an overload of the same name, not an
    ''' Nld-suffixed member.
    ''' </summary>
    Overloads ReadOnly Property Countries As IDataTableObject
    Overloads ReadOnly Property Countries(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property Currencies As IDataTableObject
    Overloads ReadOnly Property Currencies(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property IntBanks As IDataTableObject
    Overloads ReadOnly Property IntBanks(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property IntBankTypes As IDataTableObject
    Overloads ReadOnly Property IntBankTypes(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property PaymentTerms As IDataTableObject
    Overloads ReadOnly Property PaymentTerms(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property Taxes As IDataTableObject
    Overloads ReadOnly Property Taxes(noLoadData As Boolean) As IDataTableObject

    ''' <summary>
    ''' The two overloads are distinct interface members, so an implementation may answer them with
    ''' different instances.
    ''' </summary>
    Overloads ReadOnly Property Accounts As IDataTableObject
    Overloads ReadOnly Property Accounts(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property AccTypes As IDataTableObject
    Overloads ReadOnly Property AccTypes(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property PaymentTypes As IDataTableObject
    Overloads ReadOnly Property PaymentTypes(noLoadData As Boolean) As IDataTableObject

End Interface
