' Holds Contact rows for an AddressManager and, when built for one parent row, restricts them to
' that parent and stamps the parent's key onto newly inserted contacts. Each parent-specific
' constructor builds a filter on the matching foreign-key column and registers the parent under a
' fixed name; the Friend parent properties read it back and InsertItemCore uses whichever are set.
' Find and ItemByPk both search the loaded items by Key.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports System.ComponentModel.DataAnnotations
Imports System.Data
Imports Gallanix.Dal

<DisplayName("Kontakte")>
<Description("Tabelle: tblContacts. Kontakte zu Adressen")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblContacts", DataTableName:="Contacts", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Contacts
    Inherits Table(Of Contact, AddressManager)

    ''' <summary>
    ''' Search for an Item with the Given Key.
    ''' </summary>
    ''' <returns>Retruns the Contact or Nothing if no Contact found</returns>
    Public Function Find(ByVal key As Guid) As Contact
        ' Compares with the Guid = operator over the loaded items and yields Nothing when no
        ' contact has that key.
        Find = (From itm In Me Where itm.Key = key).FirstOrDefault
    End Function

    ''' <summary>
    ''' Sets for all Items except that one will be excludet in List (exculdeKey) IsInvoiceContact=False (must done for multiple possible InvoiceContacts)
    ''' </summary>
    Friend Sub OnlyOneIsInvoiceContact(excludeKey As Guid)
        ' Only a list built with the Address constructor has Adr set; any other list leaves every
        ' flag unchanged. Example: contacts A (excludeKey, flag True), B (True) and C (False) end
        ' with only A still True.
        If Adr IsNot Nothing Then
            ' The matching items are copied into a list before any flag changes, so the loop works
            ' on a fixed set that the filter is not evaluated against again.
            Dim qItms As List(Of Contact) = (From itm In Me Where itm.Key <> excludeKey AndAlso
                                                   itm.IsInvoiceContact).ToList
            For Each itm As Contact In qItms
                itm.IsInvoiceContact = False
            Next
        End If
    End Sub

    Friend Sub New(inManager As AddressManager)
        MyBase.New(inManager)
    End Sub

    Friend Sub New(inManager As AddressManager, noLoadData As Boolean)
        MyBase.New(inManager, noLoadData)
    End Sub

    Friend Sub New(inManager As AddressManager, filterExpression As String, sort As String)
        MyBase.New(inManager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(inManager As AddressManager, filterExpression As String)
        MyBase.New(inManager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of Contact)), sort As String, sourceList As Contacts)
        MyBase.New(inManager, getList, sort, sourceList)
    End Sub

    Friend Sub New(inManager As AddressManager, getList As Func(Of IEnumerable(Of Contact)), sourceList As Contacts)
        MyBase.New(inManager, getList, "", sourceList)
    End Sub

    Friend Sub New(inManager As AddressManager, address As Address)
        ' Guid.ToString yields hex digits and hyphens only, so the key can sit inside the quoted
        ' literal without escaping, giving ([AdrKey] = '<guid>').
        MyBase.New(inManager, Nothing, "([AdrKey] = '" & address.Key.ToString & "')", "")
        SetParentObj("Adr", address)
    End Sub

    Friend Sub New(inManager As AddressManager, salutCode As SalutCode)
        ' SCode is free text, so each single quote is doubled to keep it inside the literal: a
        ' code a'b becomes ([SalutCodeKey] = 'a''b').
        MyBase.New(inManager, Nothing, "([SalutCodeKey] = '" & Replace(salutCode.SCode, "'", "''") & "')", "")
        SetParentObj("SalutCode", salutCode)
    End Sub

    Friend Sub New(inManager As AddressManager, contactSource As ContactSource)
        MyBase.New(inManager, Nothing, "([SourceKey] = '" & contactSource.Key.ToString & "')", "")
        SetParentObj("Source", contactSource)
    End Sub

    Friend Sub New(inManager As AddressManager, contactFunction As ContactFunction)
        MyBase.New(inManager, Nothing, "([FunctionKey] = '" & contactFunction.Key.ToString & "')", "")
        SetParentObj("Function", contactFunction)
    End Sub


    <Browsable(False)>
    <[ReadOnly](True)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
"Please use the ""Manager"" property from now on!")>
    Public Shadows ReadOnly Property AddressManager() As AddressManager
        Get
            Return Manager
        End Get
    End Property

    Friend ReadOnly Property Adr() As Address
        Get
            ' Returns Nothing unless this list was built by the Address constructor; SalutCode,
            ' Source and Function below behave the same for their own constructors.
            Return GetParentObj(Of Address)("Adr")
        End Get
    End Property

    Friend ReadOnly Property SalutCode() As SalutCode
        Get
            Return GetParentObj(Of SalutCode)("SalutCode")
        End Get
    End Property

    Friend ReadOnly Property Source() As ContactSource
        Get
            Return GetParentObj(Of ContactSource)("Source")
        End Get
    End Property

    Friend ReadOnly Property [Function]() As ContactFunction
        Get
            Return GetParentObj(Of ContactFunction)("Function")
        End Get
    End Property

    Public Function ItemByPk(key As Guid) As Contact
        ' Unlike Find, returns Nothing at once for an empty list and compares keys through
        ' Object.Equals; both return the first match.
        Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault)
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As Contact)
        ' A Nothing item goes straight to the base call. Each parent that is set overwrites its
        ' foreign key on the item, so a contact added to an address's list gets that address's
        ' AdrKey whatever value it had before.
        If item IsNot Nothing Then
            If Me.Adr IsNot Nothing Then item.AdrKey = Me.Adr.Key
            If Me.SalutCode IsNot Nothing Then item.SalutCodeKey = Me.SalutCode.SCode
            If Me.Source IsNot Nothing Then item.SourceKey = Me.Source.Key
            If Me.Function IsNot Nothing Then item.FunctionKey = Me.Function.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
