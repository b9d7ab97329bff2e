' Describes an employee row with keys, first name and surname, tagged with display order and
' search/filter metadata, and satisfies IUMRow. ToString joins the two names, and UMRowName reuses
' that text as the row's label; the remaining interface members return fixed values.
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports Ixtelix.UserManagement.Api

Public Class InfoEmployees
    Implements IUMRow

    ''' <summary>
    ''' Both keys use AutoGenerateField and AutoGenerateFilter False, so generated views and filters
    ''' skip them, while NoSearch and NoFilter stay False.
    ''' </summary>
    <Display(Name:=NameOf(Key), ShortName:=NameOf(Key), Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property Key As Guid Implements Ixtelix.UserManagement.Api.IUMRow.Key

    <Display(Name:=NameOf(ContactKey), ShortName:=NameOf(ContactKey), Order:=2, AutoGenerateField:=False, AutoGenerateFilter:=False)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property ContactKey As Guid Implements Ixtelix.UserManagement.Api.IUMRow.ContactKey

    <Display(Name:=NameOf(Name), ShortName:=NameOf(Name), Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property Name As String

    ''' <summary>
    ''' The display name is "Surname", whereas the property is SurName.
    ''' </summary>
    <Display(Name:="Surname", ShortName:="Surname", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property SurName As String


    Public Overrides Function ToString() As String
        Dim sb As Text.StringBuilder = New Text.StringBuilder()

        ' VB's & treats Nothing as empty, so Name "Anna" and SurName Nothing gives "Anna ".
        Dim zusammenSt As String = Me.Name & " " & Me.SurName

        Call sb.Append(zusammenSt)

        Return sb.ToString()

    End Function

#Region "IUMRow"

    ''' <summary>
    ''' Every instance reports 0.
    ''' </summary>
    ReadOnly Property UMRowNbr As Integer Implements IUMRow.UMRowNbr
        Get
            Return 0
        End Get
    End Property

    ReadOnly Property UMRowName As String Implements IUMRow.UMRowName
        Get
            Return Me.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Writes are discarded, so reads always give False.
    ''' </summary>
    Public Property IsSelectedCompany As Boolean Implements IUMRow.IsSelectedCompany
        Get
            Return False
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Public Property Access As AccessType Implements IUMRow.Access
        Get
            ' Nothing here yields AccessType's default value, and assignments are ignored.
            Return Nothing
        End Get
        Set(value As AccessType)
        End Set
    End Property

    ''' <summary>
    ''' No edit tracking is kept: this gives DateTime.MinValue and UserEdited gives an empty string.
    ''' </summary>
    Public ReadOnly Property DateEdited As DateTime Implements IUMRow.DateEdited
        Get
            Return DateTime.MinValue
        End Get
    End Property

    Public ReadOnly Property UserEdited As String Implements IUMRow.UserEdited
        Get
            Return String.Empty
        End Get
    End Property

#End Region

End Class
