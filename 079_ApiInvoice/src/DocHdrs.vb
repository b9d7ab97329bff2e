' Wraps document header rows in a list that loads by filter and sort. The list can be scoped to an
' address or a parent object, and it offers lookups by key, document number and invoice number.
' Parent-scoped constructors build a key filter and store the parent by name; InsertItemCore reads
' those parents back to copy their keys onto new rows, and InsertItem sets each inserted header's
' InvDate to today. Most constructors sort by DocNr, while the address constructor sorts by newest
' invoice date first.
Imports System.Text
Imports Ixtelix.Data

<System.ComponentModel.DisplayName("Dokumente")>
<System.ComponentModel.Description("Tabelle: tblDocHdr. Table storing the header of an invoice, qoutes, delivery papers, e.g.")>
<GridEditable(False)>
<EntityClassMetadata(TableName:="tblDocHdr", DataTableName:="DocHdr", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="DocNr")>
Public Class DocHdrs
    Inherits Gallanix.Dal.Table(Of DocHdr, InvoiceManager)

    ''' <summary>
    ''' Scopes the list to one invoice address and sorts by InvDate in descending order, so the
    ''' newest invoice comes first.
    ''' </summary>
    Friend Sub New(ByVal parent As InvoiceManager, ByVal addressKey As Guid)
        MyBase.New(parent, Nothing, CreateFilterStringByAddress(addressKey), "InvDate DESC")
    End Sub


    ''' <summary>
    ''' Builds the filter for the address constructor: a key g becomes (InvAddressKey = 'g'), with g
    ''' in the Guid's default string form. Unlike the other filters, the column name has no square
    ''' brackets.
    ''' </summary>
    Private Shared Function CreateFilterStringByAddress(ByVal addressKey As Guid) As String
        Dim sb As New StringBuilder
        sb.Append("(")

        sb.Append("InvAddressKey")
        sb.Append(" = '")
        sb.Append(addressKey.ToString())
        sb.Append("')")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' The third parameter is never read. Its Object type keeps this overload apart from the Friend
    ''' constructor that takes a String sort. After base construction it calls Requery and then
    ''' assigns Filter with the same expression, sorted by DocNr.
    ''' </summary>
    Public Sub New(ByVal parent As InvoiceManager, ByVal filterExpression As String, ByVal tmp As Object)
        MyBase.New(parent, Nothing, filterExpression, "DocNr")
        Requery()
        Me.Filter = filterExpression
    End Sub

    Public ReadOnly Property IsHistory As Boolean
        Get
            ' Always False for this list type.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Matches case-insensitively under the current culture, and the first hit wins: "re-100" finds
    ''' a header stored as "RE-100". An empty list or blank input returns Nothing.
    ''' </summary>
    Public Function ItemByDocNbr(docNr As String) As DocHdr

        If Count = 0 Then Return Nothing
        If String.IsNullOrWhiteSpace(docNr) Then Return Nothing

        Return (From itm In Me
                       Where String.Equals(itm.DocNr, docNr, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault

    End Function


    ''' <summary>
    ''' Checks if the given docNr already exists at another docHdr
    ''' </summary>
    ''' <param name="docNr">The docNr to be checked</param>
    ''' <param name="key">The key of the docHdr to be excluded from checking</param>
    ''' <returns>Whether the given docNr already exists or not</returns>
    Friend Function Exists(docNr As String, key As Guid) As Boolean

        ' A blank number never counts as taken, and only the items loaded in this list are
        ' searched. Example: with headers A holding "R1" and B holding "r1", Exists("R1", A.Key)
        ' is True because B matches; with A alone it is False.
        If String.IsNullOrWhiteSpace(docNr) Then Return False
        If Count = 0 Then Return False

        Return If((From item In Me
                   Where String.Equals(item.DocNr, docNr, StringComparison.CurrentCultureIgnoreCase) AndAlso
                         item.Key <> key).FirstOrDefault IsNot Nothing, True, False)

    End Function

    ''' <summary>
    ''' Same rules as ItemByDocNbr, applied to InvNbr.
    ''' </summary>
    Public Function ItemByInvNbr(invNbr As String) As DocHdr

        If Count = 0 Then Return Nothing
        If String.IsNullOrWhiteSpace(invNbr) Then Return Nothing

        Return (From itm In Me
                       Where String.Equals(itm.InvNbr, invNbr, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault

    End Function


    ''' <summary>
    ''' InvDate is set after the base insert, so any date the caller put on the item is replaced by
    ''' today's date with no time part.
    ''' </summary>
    Protected Overrides Sub InsertItem(index As Integer, item As DocHdr)

        MyBase.InsertItem(index, item)
        item.InvDate = Date.Today

    End Sub

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   noLoadData As Boolean)
        MyBase.New(manager,
                   noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   filterExpression As String,
                   sort As String)
        MyBase.New(manager,
                   Nothing,
                   filterExpression,
                   sort)
    End Sub

    ''' <summary>
    ''' This default sort is DocNr, whereas the matching DocHdrHists constructor passes an empty
    ''' sort.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                    filterExpression As String)
        MyBase.New(manager,
                   Nothing,
                   filterExpression,
                   "DocNr")
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   getList As Func(Of IEnumerable(Of DocHdr)),
                   sort As String,
                   sourceList As DocHdrs)
        MyBase.New(manager,
                   getList,
                   sort,
                   sourceList)
    End Sub

    Friend Sub New(manager As InvoiceManager,
                   getList As Func(Of IEnumerable(Of DocHdr)),
                   sourceList As DocHdrs)
        MyBase.New(manager,
                   getList,
                   "DocNr",
                   sourceList)
    End Sub

    ''' <summary>
    ''' The filter is ([InvDeductionKey] = '&lt;key&gt;') sorted by DocNr. The parent is stored
    ''' under "InvDeduction", which must match the name the InvDeduction property reads.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   deduction As Deduction)
        MyBase.New(manager,
                   Nothing,
                   $"([InvDeductionKey] = '{deduction.Key.ToString()}')", "DocNr")

        SetParentObj(Of Deduction)("InvDeduction", deduction)

    End Sub

    Friend ReadOnly Property InvDeduction As Deduction
        Get
            Return GetParentObj(Of Deduction)("InvDeduction")
        End Get
    End Property


    Friend Sub New(manager As InvoiceManager,
                   docParam As DocParam)
        MyBase.New(manager,
                   Nothing,
                   $"([DocParamKey] = '{docParam.Key.ToString()}')", "DocNr")

        SetParentObj(Of DocParam)("DocParam", docParam)

    End Sub

    Friend ReadOnly Property DocParam As DocParam
        Get
            Return GetParentObj(Of DocParam)("DocParam")
        End Get
    End Property


    Friend Sub New(manager As InvoiceManager,
                   docSource As DocSource)
        MyBase.New(manager,
                   Nothing,
                   $"([DocSourceKey] = '{docSource.Key.ToString()}')", "DocNr")

        SetParentObj(Of DocSource)("DocSource", docSource)

    End Sub

    Friend ReadOnly Property DocSource As DocSource
        Get
            Return GetParentObj(Of DocSource)("DocSource")
        End Get
    End Property


    Friend Sub New(manager As InvoiceManager,
                   docType As DocType)
        MyBase.New(manager,
                   Nothing,
                   $"([DocTypeKey] = '{docType.Key.ToString()}')", "DocNr")

        SetParentObj(Of DocType)("DocType", docType)

    End Sub

    Friend ReadOnly Property DocType As DocType
        Get
            Return GetParentObj(Of DocType)("DocType")
        End Get
    End Property


    ''' <summary>
    ''' The InvAddition parent is stored as "InvAdd", the name that both the InvAdd property and
    ''' InsertItemCore read back.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager,
                   invAddition As InvAddition)
        MyBase.New(manager,
                   Nothing,
                   $"([InvAddKey] = '{invAddition.Key.ToString()}')", "DocNr")

        SetParentObj(Of InvAddition)("InvAdd", invAddition)

    End Sub

    Friend ReadOnly Property InvAdd As InvAddition
        Get
            Return GetParentObj(Of InvAddition)("InvAdd")
        End Get
    End Property


#Region "Manager"


    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & "Please use the ""Manager"" property from now on!", False)>
    <System.ComponentModel.Browsable(False)>
    <System.ComponentModel.ReadOnly(True)>
    Public ReadOnly Property InvoiceManager() As InvoiceManager
        Get
            Return Manager
        End Get
    End Property


    ''' <summary>
    ''' Scans the loaded items one by one and returns Nothing for an empty list or an unknown key.
    ''' </summary>
    Public Function ItemByPk(key As System.Guid) As DocHdr

        Return If(Count > 0,
                   (From itm In Me
                       Where itm.Key = key).FirstOrDefault,
                   Nothing)

    End Function

#End Region

    ''' <summary>
    ''' Copies the key of each parent that is set onto the item before the base insertion. Unlike
    ''' DocHdrHists, this list has no HistKeyFrom parent. A Nothing item skips the copying and still
    ''' goes to the base call.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As DocHdr)

        If item IsNot Nothing Then
            If InvDeduction IsNot Nothing Then
                item.InvDeductionKey = InvDeduction.Key
            End If
            If DocParam IsNot Nothing Then
                item.DocParamKey = DocParam.Key
            End If
            If DocSource IsNot Nothing Then
                item.DocSourceKey = DocSource.Key
            End If
            If DocType IsNot Nothing Then
                item.DocTypeKey = DocType.Key
            End If
            If InvAdd IsNot Nothing Then
                item.InvAddKey = InvAdd.Key
            End If

        End If

        MyBase.InsertItemCore(index, item)

    End Sub


End Class
