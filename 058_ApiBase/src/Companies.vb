Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal

''' <summary>
''' The companies (mandants), ordered by CompanyNr. A company added without a number gets the
''' next free one.
''' </summary>
<DisplayName("Mandanten")>
<Description("Tabelle: tblCompanies. Table of definition of mandanten")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblCompanies", DataTableName:="Companies", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="CompanyNr")>
Public Class Companies
    Inherits Table(Of Company, BaseDataManager)

    Friend Sub New(ByVal manager As BaseDataManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(ByVal manager As BaseDataManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Company)
        If item IsNot Nothing AndAlso item.CompanyNr = 0 Then item.CompanyNr = GetNextPosNr()
        MyBase.InsertItem(index, item)
    End Sub

    ''' <summary>
    ''' The number for a new company: one above the highest in the list, 1 for the first.
    ''' </summary>
    Public Function GetNextPosNr() As Integer
        If Count = 0 Then Return 1
        Return Me.Max(Function(itm) itm.CompanyNr) + 1
    End Function

    Public Function ItemByPk(ByVal key As Guid) As Company
        Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault()
    End Function

End Class
