' Defines the Countries collection, which maps the tblCountries table to Country items under a
' FinancialManager and, unlike Banks, is marked editable in grids. Its Friend constructors only
' forward the manager, filter, sort or list supplier to the generic Table base. ItemByPk returns
' the first item whose Key equals the given Guid, or Nothing when the collection is empty or has
' no match.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Api.Common
Imports Ixtelix.Data
Imports Gallanix.Dal

<DisplayName("Länder")>
<Description("Tabelle: tblCountries. Tabelle der Länder; table of countries Lukas: Already exists in Address module")>
<EntityClassMetadata(TableName:="tblCountries", DataTableName:="Countries", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<GridEditableAttribute(True)>
Public Class Countries
    Inherits Table(Of Country, FinancialManager)
    Friend Sub New(manager As FinancialManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As FinancialManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' As in Banks, the filter overloads pass Nothing as the list supplier and an empty sort when
    ''' none is given.
    ''' </summary>
    Friend Sub New(manager As FinancialManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As FinancialManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Country)), sort As String, sourceList As Countries)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As FinancialManager, getList As Func(Of IEnumerable(Of Country)), sourceList As Countries)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property FinancialManager As FinancialManager
        Get
            Return Manager
        End Get
    End Property
    Public Function ItemByPk(key As Guid) As Country
        If Count <= 0 Then
            Return Nothing
        Else
            Return Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault
        End If
    End Function
End Class
