' Holds the rows of tblCashJournal as a typed collection of CashJournal items for a
' CashDeskManager. Constructors select rows by receipt number, by CashDevice key, by journalized
' number, or by a filter the caller supplies. The two parent-based constructors store their parent
' under a name, "CashDevice" or "JournalizedNumberObj". The matching related properties read that
' parent back, and InsertItemCore copies the device key and the journal number onto newly inserted
' items. ExistsJournalNbr and ItemByPk scan only the items already loaded.
Imports System.Collections.Generic
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Data

''' <summary>
''' Kassen-Journal
''' </summary>
<ComponentModel.DisplayName("Kassenjournal")> _
<ComponentModel.Description("Tabelle: tblCashJournal. Journal of all cash transactions of all cash devices")> _
<Ixtelix.Data.GridEditable(False)> _
<Ixtelix.Data.EntityClassMetadata(TableName:="tblCashJournal", _
                              DataTableName:="CashJournal", _
                              ConflictOption:=ConflictOption.OverwriteChanges, _
                              FilteringOnServer:=True)> _
Public Class CashJournals
  Inherits Table(Of CashJournal, CashDeskManager)

#Region "Constructors"
  Friend Sub New(ByVal parent As CashDeskManager, ByVal nbr As Integer)
    ' Selects the rows with one receipt number, sorted by ReceiptNbr; for example, nbr 42 gives
    ' the filter "(ReceiptNbr = '42')".
    MyBase.New(parent, filterExpression:=CreateFilterString(nbr.ToString()), sort:="ReceiptNbr")
  End Sub

  ''' <summary>
  ''' Puts the given text verbatim between single quotes after "ReceiptNbr = " and wraps the whole
  ''' filter in parentheses.
  ''' </summary>
  Private Shared Function CreateFilterString(nbr As String) As String
    Dim fs As System.Text.StringBuilder = New System.Text.StringBuilder()

    fs.Append("(")

    fs.Append("ReceiptNbr")
    fs.Append(" = '")
    fs.Append(nbr)
    fs.Append("')")

    Return fs.ToString()
  End Function
#End Region
  ''' <summary>
  ''' Überprüft, ob die angegebenen Journalnummer existiert.
  ''' </summary>
  ''' <param name="nbr">Zu überprüfende Journal-Nummer. Integer</param>
  ''' <returns>True, wenn vorhanden, sonst False.</returns>
  ''' <remarks>Prüfen ob ein Journal-Eintrag mit der angegebenen Nummer bereits existiert.</remarks>
  Public Function ExistsJournalNbr(nbr As Integer) As Boolean
    ' Compares JournalNbr, not the ReceiptNbr used by the receipt-number constructor, and looks
    ' only at loaded items; an empty collection yields False.
    Return (From itm As CashJournal In Me _
               Where itm.JournalNbr = nbr _
            ).Count() <> 0
  End Function
#Region "Constructors for related tables"

  Friend Sub New(ByVal manager As CashDeskManager, ByVal cashDevice As CashDevice)
    ' The device key is quoted as text in the filter, and an empty sort leaves the ordering
    ' unspecified here.
    MyBase.New(manager, _
                filterExpression:="([CashDeviceKey] = '" & _
                                  cashDevice.Key.ToString() & "')", _
                sort:="" _
                )

    MyBase.SetParentObj("CashDevice", cashDevice)
  End Sub
  Friend Sub New(ByVal manager As CashDeskManager, journalized As Journalized)
    ' The journal number is joined in without quotes; for example, JournalNumber 7 gives
    ' "([JournalizedNumber] = 7)".
    MyBase.New(manager, _
                filterExpression:="([JournalizedNumber] = " & journalized.JournalNumber & ")", _
                sort:="" _
                )

    ' This parent name must match the one read by JournalizedNumberObj, or InsertItemCore will not
    ' copy the journal number.
    MyBase.SetParentObj("JournalizedNumberObj", journalized)
  End Sub
#End Region

#Region "Related entities "

  ''' <summary>
  ''' Parent ITEM in table: CashDevice (CashDevice). Cash device. One physical instance of a cash device in the cash desk.
  ''' </summary>
  Friend ReadOnly Property CashDevice() As CashDevice
    Get
      Return MyBase.GetParentObj(Of CashDevice)("CashDevice")
    End Get
  End Property

  ''' <summary>
  ''' Parent ITEM: Journalized (JournalizedNumberObj). Journalizing run the journal entries belong to.
  ''' </summary>
  Friend ReadOnly Property JournalizedNumberObj() As Journalized
    Get
      Return MyBase.GetParentObj(Of Journalized)("JournalizedNumberObj")
    End Get
  End Property
#End Region
  Friend Sub New(ByVal manager As CashDeskManager)
    MyBase.New(manager)
  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, ByVal noLoadData As Boolean)
    MyBase.New(manager, noLoadData)
  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, ByVal filterExpression As String, ByVal sort As String)
    MyBase.New(manager, Nothing, filterExpression, sort)
  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, ByVal filterExpression As String)
    ' Unlike the detail collection, the default sort here is an empty string rather than a column
    ' name.
    MyBase.New(manager, Nothing, filterExpression, "")
  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, _
                 ByVal getList As Func(Of IEnumerable(Of CashJournal)), _
                 ByVal sort As String, ByVal sourceList As CashJournals)
    MyBase.New(manager, getList, sort, sourceList)

  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, _
                 ByVal getList As Func(Of IEnumerable(Of CashJournal)), _
                 ByVal sourceList As CashJournals)
    ' Passes an empty sort along with the supplied list source and source collection.
    MyBase.New(manager, getList, "", sourceList)

  End Sub

#Region "Properties"
  ''' <summary>
  ''' Returns the cash-desk manager instance.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
            "Please use the ""Manager"" property from now on!", False)> _
  <ComponentModel.Browsable(False), _
  ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property CashDeskManager() As CashDeskManager
    Get
      ' Returns the same object as the base Manager property.
      Return MyBase.Manager
    End Get
  End Property

#End Region

#Region "ItemByPk"
  Public Function ItemByPk(ByVal key As System.Guid) As CashJournal
    ' An empty collection returns Nothing; otherwise the result is the first item whose Key equals
    ' the Guid by value, or Nothing if none does.
    Return If(MyBase.Count() > 0, (From itm As CashJournal In Me _
                                      Where Object.Equals(itm.Key, key) _
                                      ).FirstOrDefault(), Nothing)
  End Function

#End Region

  Protected Overrides Sub InsertItemCore(index As Integer, item As CashJournal)
    ' The two parents are checked separately, but each constructor in this class sets at most one,
    ' so at most one of these fields is overwritten for collections built here.
    If item IsNot Nothing Then
      If Me.CashDevice IsNot Nothing Then
        item.CashDeviceKey = Me.CashDevice.Key
      End If
      If JournalizedNumberObj IsNot Nothing Then
        item.JournalizedNumber = JournalizedNumberObj.JournalNumber
      End If
    End If
    ' Parent values are assigned before the base insert, so the item is inserted already linked.
    MyBase.InsertItemCore(index, item)
  End Sub


End Class
