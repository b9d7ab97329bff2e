' Common shape of a row in the rights screens: a key, number, name and contact key, plus a
' selection flag and an access level that can both be changed.
Imports System.Data.Common
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports System.ComponentModel

Public Interface IUMRow

    ReadOnly Property Key As Guid
    ReadOnly Property UMRowNbr As Integer
    ReadOnly Property UMRowName As String
    ReadOnly Property ContactKey As Guid
    Property IsSelectedCompany As Boolean
    Property Access As AccessType
    ReadOnly Property DateEdited As Date
    ReadOnly Property UserEdited As String

End Interface
