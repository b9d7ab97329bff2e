' Declares the parts and object data contract in the same shape as the other manager interfaces: a
' read-only Application, settable CurrentUser, CompanyNr and FinYearNr, and eleven tables. Each
' table is exposed as an IDataTableObject through a plain property and through an Nld property
' that takes a Boolean noLoadData. The tables cover parts with their groups and places, order
' types, VeVaCodes and several object tables such as ObjectItemsToParts and ObjectUses.
Imports System.ComponentModel
Imports Ixtelix.Data

<Description("Lädt die Daten aus der Danbank und ermöglicht den Zugriff auf die Entitätsklassen.")>
Public Interface IPartsManager

    ReadOnly Property Application As IApplication

    Property CurrentUser As String
    Property CompanyNr As Integer
    Property FinYearNr As Integer
    
    ReadOnly Property VeVaCodes As IDataTableObject
    ReadOnly Property VeVaCodesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PartGroups As IDataTableObject
    ReadOnly Property PartGroupsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property PartPlaces As IDataTableObject
    ReadOnly Property PartPlacesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property Parts As IDataTableObject
    ''' <summary>
    ''' Because Nld members take an argument, VB callers reach them as PartsNld(False) or
    ''' PartsNld(True), while the plain Parts property takes none.
    ''' </summary>
    ReadOnly Property PartsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property OrderTypes As IDataTableObject
    ReadOnly Property OrderTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectItems As IDataTableObject
    ReadOnly Property ObjectItemsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectItemTypes As IDataTableObject
    ReadOnly Property ObjectItemTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectTypes As IDataTableObject
    ReadOnly Property ObjectTypesNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectIdentifiers As IDataTableObject
    ReadOnly Property ObjectIdentifiersNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectItemsToParts As IDataTableObject
    ReadOnly Property ObjectItemsToPartsNld(noLoadData As Boolean) As IDataTableObject

    ReadOnly Property ObjectUses As IDataTableObject
    ReadOnly Property ObjectUsesNld(noLoadData As Boolean) As IDataTableObject

End Interface
