' Typed collections for invoice runs and per-user printer definitions, built on the generic table
' base and each bound to an InvoiceManager. The constructors differ only in how rows are selected:
' all rows, no load, a filter with or without a sort, a delegate-supplied list with a source
' collection, or a fixed filter on a run number or printer-definition key. Lookups scan the rows
' already held in the collection with LINQ and do not query again. A printer-definition collection
' built for one PrinterDefName records it as parent and stamps its key on each inserted item, and
' Find resolves printer settings for the application's current user.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel

<Ixtelix.Data.GridEditableAttribute(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblInvoiceRuns", DataTableName:="InvoiceRuns", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="RunType, Status, RunNr")>
<DisplayName("Fakturaläufe")>
<Description("Tabelle: tblInvoiceRuns. <caption=Fakturaläufe> <grid=0> <tableuse=edit>")>
Public Class InvoiceRuns
    Inherits Gallanix.Dal.Table(Of InvoiceRun, InvoiceManager)

    ''' <summary>
    ''' Loads only the rows matching CreateFilterString; because RunNr is unique in the metadata, at
    ''' most one run is expected.
    ''' </summary>
    Friend Sub New(parent As InvoiceManager, runNr As Integer)
        MyBase.New(parent, Nothing, CreateFilterString(runNr), "RunType, Status, RunNr")
    End Sub

    ''' <summary>
    ''' Builds the filter text; runNr 42 gives "(RunNr = 42)" and -3 gives "(RunNr = -3)". No
    ''' quoting is needed because the value is an integer.
    ''' </summary>
    Private Shared Function CreateFilterString(runNr As Integer) As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("(")
        sb.Append("RunNr")
        sb.Append(" = ")
        sb.Append(runNr)
        sb.Append(")")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns the first run number at or above runNr for which Manager.ExistsInvRunNr is False.
    ''' For example, runNr 0 with runs 1 and 2 existing tries 1, 2 and 3 and returns 3. The check
    ''' goes through the manager, not this collection's loaded rows.
    ''' </summary>
    Public Function GetNextInvRunNr(runNr As Integer) As Integer
        GetNextInvRunNr = runNr
        ' Only 0 is remapped; a negative runNr is used as the starting value unchanged.
        If GetNextInvRunNr = 0 Then GetNextInvRunNr = 1
        Do While Me.Manager.ExistsInvRunNr(GetNextInvRunNr)
            GetNextInvRunNr = GetNextInvRunNr + 1
        Loop
    End Function

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        MyBase.New(manager, Nothing, filterExpression, "RunType, Status, RunNr")
    End Sub


    ''' <summary>
    ''' The delegate and source collection are forwarded to the base together with the caller's
    ''' sort; the next overload supplies the default run sort instead.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of InvoiceRun)), sort As String, sourceList As InvoiceRuns)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub


    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of InvoiceRun)), sourceList As InvoiceRuns)
        MyBase.New(manager, getList, "RunType, Status, RunNr", sourceList)
    End Sub

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                      "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property

    Public Overloads Function ItemByPk(key As Guid) As InvoiceRun
        ' Returns Nothing at once for an empty collection; otherwise it scans the held items in
        ' order and returns the first whose Key equals key, or Nothing.
        If MyClass.Count <= 0 Then Return Nothing
        Return MyClass.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
    End Function

    Public Overloads Function ItemByUk(runNr As Integer) As InvoiceRun
        If MyClass.Count <= 0 Then Return Nothing
        ' Object.Equals boxes both integers and compares them by value, so this returns the first
        ' held run whose RunNr equals runNr.
        Return MyClass.Where(Function(itm) Object.Equals(itm.RunNr, runNr)).FirstOrDefault()
    End Function
End Class


<Ixtelix.Data.GridEditableAttribute(False)>
<Ixtelix.Data.EntityClassMetadata(TableName:="tblPrintDefsUser", DataTableName:="PrintDefsUser", ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
<DisplayName("Druckereinstellungen pro Benutzer")>
<Description("Tabelle: tblPrintDefsUser. Savings of printer definition per user")>
Public Class PrintDefsUsers
    Inherits Gallanix.Dal.Table(Of PrintDefsUser, InvoiceManager)

    Friend Sub New(manager As InvoiceManager)
        MyBase.New(manager)
    End Sub

    Friend Sub New(manager As InvoiceManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub

    Friend Sub New(manager As InvoiceManager, filterExpression As String)
        ' Passes an empty sort, unlike InvoiceRuns, which supplies its default order.
        MyBase.New(manager, Nothing, filterExpression, "")
    End Sub

    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of PrintDefsUser)), sort As String, sourceList As PrintDefsUsers)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub


    Friend Sub New(manager As InvoiceManager, getList As Func(Of IEnumerable(Of PrintDefsUser)), sourceList As PrintDefsUsers)
        MyBase.New(manager, getList, "", sourceList)
    End Sub

    ''' <summary>
    ''' The filter embeds the Guid text in quotes, for example "([PtrDefNameKey] = '&lt;guid&gt;')".
    ''' printerDefName.Key is read before anything else, so printerDefName must not be Nothing.
    ''' </summary>
    Friend Sub New(manager As InvoiceManager, printerDefName As PrinterDefName)
        MyBase.New(manager, Nothing,
                   "([PtrDefNameKey] = '" + printerDefName.Key.ToString + "')",
                   String.Empty)
        ' Registers the parent under "PtrDefName"; the PtrDefName property reads it back, and
        ' InsertItemCore uses it to stamp new items.
        SetParentObj("PtrDefName", printerDefName)
    End Sub

    Friend ReadOnly Property PtrDefName As PrinterDefName
        Get
            Return GetParentObj(Of PrinterDefName)("PtrDefName")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
                      "Please use the ""Manager"" property from now on!", False)>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public ReadOnly Property InvoiceManager As InvoiceManager
        Get
            Return Manager
        End Get
    End Property


    Public Overloads Function ItemByPk(key As Guid) As PrintDefsUser
        If MyClass.Count <= 0 Then Return Nothing
        Return MyClass.Where(Function(itm) Object.Equals(itm.Key, key)).FirstOrDefault()
    End Function


    ''' <summary>
    ''' Insert a new <see cref="PrintDefsUser">printer definition</see> for the user.
    ''' </summary>
    ''' <param name="index">Index where the <see cref="PrintDefsUser">printer definition</see> should be inserted.</param>
    ''' <remarks>The inserted <see cref="PrintDefsUser">printer definition</see> gets the key of the parent printer definition name.</remarks>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As PrintDefsUser)
        'Set the ParentObj
        If item IsNot Nothing AndAlso PtrDefName IsNot Nothing Then item.PtrDefNameKey = PtrDefName.Key
        ' The key is set before the base insert, so the item already carries its parent's key when
        ' it enters the collection; if the item is Nothing or the collection has no parent, the
        ' item goes through unchanged.
        MyBase.InsertItemCore(index, item)
    End Sub


    ''' <summary>
    ''' Find a <see cref="PrintDefsUser">printer definition</see> for the passed ptrDefNameKey and for the passed user.
    ''' </summary>
    ''' <param name="ptrDefNameKey">Key of the <see cref="PrintDefsUser">printer definition</see> we search for.</param>
    ''' <returns>The <see cref="PrintDefsUser">printer definition</see> for the key of the <see cref="PrintDefsUser">printer definition</see> and passed user or <see cref="Nothing"></see> when no <see cref="PrintDefsUser">printer definition</see> could be found.</returns>
    Public Overloads Function Find(ptrDefNameKey As Guid, userName As String) As PrintDefsUser
        ' Matches on the exact key and on the user name, compared case-insensitively under the
        ' current culture; String.Equals also treats two Nothing names as equal, and the first
        ' match is returned if several exist.
        Return MyClass.Where(
                   Function(itm) itm.PtrDefNameKey = ptrDefNameKey AndAlso String.Equals(itm.User, userName, StringComparison.CurrentCultureIgnoreCase)).
                   FirstOrDefault
    End Function

    ''' <summary>
    ''' Find a <see cref="PrintDefsUser">printer definition</see> for the passed ptrDefNameKey and for the current user.
    ''' </summary>
    ''' <param name="ptrDefNameKey">Key of the <see cref="PrintDefsUser">printer definition</see> we search for.</param>
    ''' <returns>The <see cref="System.Drawing.Printing.PrinterSettings">printersettings</see> for the key of the <see cref="PrintDefsUser">printer definition</see> or <see cref="Nothing"></see> when no <see cref="PrintDefsUser">printer definition</see> could be found.</returns>
    Public Overloads Function Find(ptrDefNameKey As Guid) As System.Drawing.Printing.PrinterSettings
        ' Guid.Empty returns Nothing without scanning.
        If ptrDefNameKey <> Guid.Empty Then
            Dim printDefUser As PrintDefsUser = Nothing
            ' The user name comes from the manager's application, so results depend on who is
            ' logged in.
            printDefUser = Find(ptrDefNameKey, Me.Manager.Application.CurrentUser)
            If printDefUser IsNot Nothing Then
                ' Returns the matched row's PrinterSettings; when no row matches, control falls
                ' through to Nothing.
                Return printDefUser.PrinterSettings
            End If
        End If
        Return Nothing
    End Function

End Class
