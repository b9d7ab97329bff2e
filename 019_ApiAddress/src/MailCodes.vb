' Wraps tblMailCodes rows as a typed Table collection of MailCode items owned by an
' AddressManager. The constructors either load by the base's defaults, filter and sort the rows,
' or clone them from a getList delegate. The lookup methods search the items already held in
' memory, by the Guid primary key or by the unique Code.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Mailing Codes"),
Description("Tabelle: tblMailCodes. <caption=Mailing Codes> <grid=1> <tableuse=edit>"),
GridEditable(true),
EntityClassMetadata(TableName:="tblMailCodes", DataTableName:="MailCodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class MailCodes
    Inherits Table(Of MailCode, Api.Address.AddressManager)

#Region "Constructor"
    ''' <summary>
    ''' Passes only the manager, so loading follows the base Table's defaults.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String, ByVal sort As String)
        ' Nothing goes in as getList, so the rows are selected by the filter expression and sort.
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
#End Region

#Region "Constructors for Clones"
    ''' <summary>
    ''' In a clone, the getList delegate supplies the items and sourceList names the collection they
    ''' come from.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of MailCode)), ByVal sort As String, ByVal sourceList As MailCodes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of MailCode)), ByVal sourceList As MailCodes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' The False argument makes the compiler give a warning, not an error. The property returns the
    ''' same object as Manager.
    ''' </summary>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
        "Please use the ""Manager"" property from now on!", False),
        Browsable(False),
        [ReadOnly](True)>
    Public ReadOnly Property AddressManager() As Api.Address.AddressManager
        Get
            Return Manager
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Returns the first item whose Key equals the given Guid. The result is Nothing when the
    ''' collection is empty or nothing matches.
    ''' </summary>
    Public Function ItemByPk(ByVal key As System.Guid) As MailCode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function
    ''' <summary>
    ''' Compares strings with an ordinal, case-sensitive test, so "AB" does not find "ab". Because
    ''' the Code getter returns "" for an empty column, passing "" matches those rows.
    ''' </summary>
    Public Function ItemByUk(ByVal code As String) As MailCode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.Code, code)).FirstOrDefault
    End Function
#End Region

End Class
