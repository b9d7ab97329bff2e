' Table of Deduction rows under an InvoiceManager, with ItemByPk to find one row by its Guid key.
' Every constructor forwards to the Table base. The filter and list overloads pass Nothing or an
' empty sort for whatever the caller omits.
Option Explicit On
Option Strict On
Option Infer On

Imports Gallanix.Dal
Imports Api.Common
Imports Ixtelix.Data
Imports System.ComponentModel


<DisplayName("Abzüge")>
<Description("Tabelle: tblDeductions. Table for definition of deduction types")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDeductions", DataTableName:="Deductions",
ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Deductions
    Inherits Table(Of Deduction, InvoiceManager)

#Region "Constructors"

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        ' No list function is given, so the rows are selected by the filter expression and sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of Deduction)), sort As String, sourceList As Deductions)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of Deduction)), sourceList As Deductions)
        ' Derives rows from getList over sourceList with an empty sort.
        MyBase.New(manager, getList, "", sourceList)
    End Sub

#End Region 'Constructors

#Region "Properties"

    <Browsable(False), [ReadOnly](True), Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
        "Please use the ""Manager"" property from now on!")>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

#End Region 'Properties

#Region "Methods"

    Public Function ItemByPk(key As Guid) As Deduction
        ' Linear search by Key. Returns Nothing for an empty table or when no row matches; if keys
        ' repeat, returns the first match.
        Return If(Count > 0, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault, Nothing)
    End Function

#End Region 'Methods

End Class
