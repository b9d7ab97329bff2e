Imports Api.Base
Imports Ixtelix.Data.Core
Imports Xunit

Public Class UIBaseTests

    Private Shared tablesCreated As Boolean

    Public Sub New()
        If Not tablesCreated Then
            TestDb.CreateTables("tblEmployees")
            tablesCreated = True
        End If
        Dim ds = Gallanix.Dal.GallanixDataSet.GetInstance
        If ds.ConnectionString <> TestDb.ConnStr Then Assert.True(New BaseDataManager(Nothing).SetConnection(ProviderName.Odbc, TestDb.ConnStr, Nothing))
    End Sub

    ''' <summary>
    ''' The employee window's table: an employee without a contact is refused with an error on
    ''' ContactKey; with a contact it is saved and read back with its description.
    ''' </summary>
    <Fact>
    Public Sub Employee_IsSavedOnlyWithAContact()
        Dim emps As Employees = New BaseDataManager(Nothing).Employees
        Dim emp As Employee = emps.AddNew()
        emp.Desc = "Chauffeur"
        Assert.False(emp.Save(False))
        Assert.Contains("Kontakt", emp.Error)
        emp.ContactKey = Guid.NewGuid()
        Assert.True(emp.Save(False), emp.Error)

        Dim read As Employee = New BaseDataManager(Nothing).Employees.First(Function(e) e.ContactKey = emp.ContactKey)
        Assert.Equal("Chauffeur", read.Desc)
    End Sub

End Class
