' Wraps the rows of tblContactToMailcodes, which link contacts to mail codes, in a typed Table
' collection owned by an AddressManager. A collection can cover the whole table, a caller's filter
' and sort, a clone fed by a getList delegate, or the subset that belongs to one Contact or one
' MailCode. The subset constructors build a key filter and register the parent under a fixed name.
' InsertItemCore later reads that parent back by the same name and stamps its key onto new rows,
' so the names used in SetParentObj and GetParentObj must stay in step.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports Ixtelix.Data
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Mailcoderelation"),
Description("Tabelle: tblContactToMailcodes. Contact to Mailcodes for multiple mailcodes" & vbTab & "relation"),
GridEditable(true),
EntityClassMetadata(TableName:="tblContactToMailcodes", DataTableName:="ContactToMailcodes", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=true)>
Public Class ContactToMailcodes
    Inherits Table(Of ContactToMailcode, Api.Address.AddressManager)

#Region "Constructor"
    Friend Sub New(ByVal manager As Api.Address.AddressManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    ''' <summary>
    ''' Nothing goes in as the base's getList argument, so the rows are defined by the filter
    ''' expression and sort, not by a delegate.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    ''' <summary>
    ''' Same as the constructor above, with an empty sort string.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub
#End Region

#Region "Constructors for Clones"
    ''' <summary>
    ''' The clone constructors give the base a getList delegate that supplies the items, plus the
    ''' source collection.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of ContactToMailcode)), ByVal sort As String, ByVal sourceList As ContactToMailcodes)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal getList As Func(Of IEnumerable(Of ContactToMailcode)), ByVal sourceList As ContactToMailcodes)
        MyBase.New(manager, getList, "", sourceList)
    End Sub
#End Region

#Region "Create subsets of Parent"
    ''' <summary>
    ''' The contact must not be Nothing, because its Key is read at once. A key of the form 3f2a…c1
    ''' gives the filter ([ContactKey] = '3f2a…c1'). The contact is then stored as the "Contact"
    ''' parent.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal contact As Contact)
        MyBase.New(manager, Nothing, "([ContactKey] = '" & contact.Key.ToString & "')", "")
        SetParentObj("Contact", contact)
    End Sub

    ''' <summary>
    ''' Returns the parent stored under "Contact". InsertItemCore checks this for Nothing, which
    ''' covers collections that were not built from a contact.
    ''' </summary>
    Friend ReadOnly Property Contact() As Contact
        Get
            Return GetParentObj(Of Contact)("Contact")
        End Get
    End Property

    ''' <summary>
    ''' Builds the filter ([MailCKey] = '&lt;guid&gt;') from the mail code's key and stores the mail
    ''' code as the "MailC" parent, which the MailC property reads.
    ''' </summary>
    Friend Sub New(ByVal manager As Api.Address.AddressManager, ByVal mailCode As MailCode)
        MyBase.New(manager, Nothing, "([MailCKey] = '" & mailCode.Key.ToString & "')", "")
        SetParentObj("MailC", mailCode)
    End Sub

    Friend ReadOnly Property MailC() As MailCode
        Get
            Return GetParentObj(Of MailCode)("MailC")
        End Get
    End Property


#End Region

#Region "Properties"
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
    ''' Scans the items in turn and returns the first whose Key equals the given Guid. The result is
    ''' Nothing when the collection is empty or nothing matches.
    ''' </summary>
    Public Function ItemByPk(ByVal key As System.Guid) As ContactToMailcode
        If Me.Count <= 0 Then
            Return Nothing
        End If
        Return Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault
    End Function
    ''' <summary>
    ''' Before the base inserts, copies the key of each parent that scoped this collection into the
    ''' new item. A row added to a contact's subset or a mail code's subset then satisfies that
    ''' subset's filter. A Nothing item skips the stamping and is passed to the base unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As ContactToMailcode)
        If item IsNot Nothing Then
            If Contact IsNot Nothing Then
                item.ContactKey = Contact.Key
            End If
            If MailC IsNot Nothing Then
                item.MailCKey = MailC.Key
            End If
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

#End Region

End Class
