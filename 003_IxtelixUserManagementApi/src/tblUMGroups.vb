Imports System.ComponentModel
Imports Ixtelix.Data

''' <summary>
''' Enumeration with Columnnames of Table tblUMGroups<br/>
''' As alternative the property Names of the Entity class can be used
''' </summary>
Public Enum tblUMGroups
    ''' <summary>
    ''' tblUMGroups.ID;System.Int32
    ''' </summary>
    <Description(" (System.Int32)")>
    ID
    ''' <summary>
    ''' tblUMGroups.GUID;System.Guid
    ''' </summary>
    <Description(" (System.Guid)")>
    GUID
    ''' <summary>
    ''' tblUMGroups.UMGroup;System.String
    ''' </summary>
    <Description(" (System.String)")>
    UMGroup
    ''' <summary>
    ''' tblUMGroups.DomainAccounts;System.String
    ''' </summary>
    <Description(" (System.String)")>
    DomainAccounts
End Enum
