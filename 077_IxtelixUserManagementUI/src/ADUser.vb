' Holds the three name fields of a directory account. The Display attributes put them in the order
' DisplayName, UserPrincipalName, SamAccountName (1, 2, 3), and the metadata marks each one as
' searchable and filterable.
Imports System.ComponentModel.DataAnnotations
Imports System.Text
Imports Ixtelix.Data

Public Class ADUser
#Region "Properties"
    <Display(Name:="DisplayName", ShortName:="DisplayName", Order:=1, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property DisplayName As String

    <Display(Name:="UserPrincipalName", ShortName:="UserPrincipalName", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property UserPrincipalName As String

    <Display(Name:="SamAccountName", ShortName:="SamAccountName", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
    <EntityMemberMetadata(NoSearch:=False, NoFilter:=False)>
    Public Property SamAccountName As String
#End Region

#Region "Overrides"
    ''' <summary>
    ''' Only DisplayName appears in the text. A Nothing DisplayName appends nothing, so the result
    ''' is an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim txt As StringBuilder = New StringBuilder
        txt.Append(DisplayName)
        Return txt.ToString
    End Function
#End Region

End Class
