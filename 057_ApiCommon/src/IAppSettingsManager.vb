Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Settings contract. Unlike the other manager interfaces, it declares each table as two overloads
''' of one name rather than a separate Nld property, so callers write SystemParameters(True) where
''' others write an Nld variant.
''' </summary>
<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IAppSettingsManager

    ''' <summary>
    ''' PricingManager reaches this manager through Application.AppSettingsManager and casts it to
    ''' the concrete AppSettingsManager, falling back to Nothing.
    ''' </summary>
    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer

    Overloads ReadOnly Property Browserdefinitions As IDataTableObject
    Overloads ReadOnly Property Browserdefinitions(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property SystemParameters As IDataTableObject
    Overloads ReadOnly Property SystemParameters(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property GlobalVars As IDataTableObject
    Overloads ReadOnly Property GlobalVars(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property SystemModules As IDataTableObject
    Overloads ReadOnly Property SystemModules(noLoadData As Boolean) As IDataTableObject

    Overloads ReadOnly Property SystemParameterDatas As IDataTableObject
    Overloads ReadOnly Property SystemParameterDatas(noLoadData As Boolean) As IDataTableObject

End Interface
