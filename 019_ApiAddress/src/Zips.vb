' Holds loaded postal-code rows as a typed table of Zip objects owned by an AddressManager. Its
' constructors pass loading options, a filter and sort, or a list-producing function with a source
' table through to the base. Lookups scan the loaded rows in memory by primary key, by code plus
' extra digits, or by place, and each returns the first match or Nothing.
Imports Ixtelix.Core
Imports Ixtelix.Data
Imports Ixtelix.Data.EntityMapping
Imports Gallanix.Dal
Imports System.ComponentModel

<DisplayName("Postleitzahlen")>
<Description("Tabelle: tblZips. Postleitzahlverzeichnis")>
<EntityClassMetadata(TableName:="tblZips",
                     DataTableName:="Zips",
                     ConflictOption:=ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True)>
<GridEditable(True)>
Public Class Zips
    Inherits Table(Of Zip, AddressManager)

#Region "ctor"

    ''' <summary>
    ''' The constructors are Friend, so only code in this assembly can create these tables.
    ''' </summary>
    Friend Sub New(manager As AddressManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As AddressManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' Passes Nothing for the list function, so the rows come from the filter expression. The
    ''' two-argument form below sends "" as the sort.
    ''' </summary>
    Friend Sub New(manager As AddressManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As AddressManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
    ''' <summary>
    ''' Builds the table from getList and sourceList instead of from a filter. The shorter overload
    ''' below passes "" as the sort.
    ''' </summary>
    Friend Sub New(manager As AddressManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of Zip)), sort As String, sourceList As Zips)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As AddressManager, getList As System.Func(Of System.Collections.Generic.IEnumerable(Of Zip)), sourceList As Zips)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

#End Region
#Region "mapping"
#End Region
#Region "relations"
#End Region
#Region "obsolete"

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
              "Please use the ""Manager"" property from now on!",
              False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property AddressManager As AddressManager
        Get
            Return Manager
        End Get
    End Property
#End Region
#Region "overrides"
#End Region

    Public Overloads Function ItemByPk(key As Guid) As Zip
        ' An empty table returns Nothing straight away. Otherwise a linear scan returns the first
        ' row whose Key equals the given Guid.
        Return If(Count > 0, Me.Where(Function(itm As Zip) itm.Key = key).FirstOrDefault(), Nothing)
    End Function

    ''' <summary>
    ''' String.Equals compares case-sensitively, and Nothing does not equal "". So a
    ''' Nothing zipZZ matches no row, as an unset ZipZZ reads as "". Both parts must match,
    ''' because one four-digit code can appear with several extra digits.
    ''' </summary>
    Public Function FindByZip(zipCode As String, zipZZ As String) As Zip
        Return Me.Where(Function(itm As Zip) String.Equals(itm.ZipCode, zipCode) AndAlso String.Equals(itm.ZipZZ, zipZZ)).FirstOrDefault()
    End Function
    Public Function FindByPlace(place As String) As Zip
        ' Unlike FindByZip, the VB = operator treats Nothing and "" as equal, so passing "" also
        ' matches rows whose Place is unset. Letter case follows the project's Option Compare
        ' setting.
        Return Me.Where(Function(itm As Zip) itm.Place = place).FirstOrDefault()
    End Function
End Class
