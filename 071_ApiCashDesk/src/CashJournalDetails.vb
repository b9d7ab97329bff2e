' Holds the rows of tblCashJournalDetail as a typed collection of CashJournalDetail items owned by
' a CashDeskManager, sorted by PosNbr unless another sort is given. The constructor that takes a
' CashJournal limits the rows to that journal's key and stores the journal as the parent named
' "CashJournal". The CashJournal property reads that parent back, and InsertItemCore uses it to
' stamp the journal key onto every item inserted afterwards. ExistsPosNbr and ItemByPk search only
' the items already loaded, in memory.
Imports System.Collections.Generic
Imports Gallanix.Dal
Imports Ixtelix.Data
Imports System.Data
Imports Api.Common

<ComponentModel.DisplayName("Journaldetails")> _
<ComponentModel.Description("Tabelle: tblCashJournalDetail. Details positions of cash journal")> _
<Ixtelix.Data.GridEditable(False)> _
<Ixtelix.Data.EntityClassMetadata(TableName:="tblCashJournalDetail", _
                              DataTableName:="CashJournalDetail", _
                              ConflictOption:=ConflictOption.OverwriteChanges, _
                              FilteringOnServer:=True, _
                              defaultSort:="PosNbr")> _
Public Class CashJournalDetails
  Inherits Table(Of CashJournalDetail, CashDeskManager)


#Region "Constructors"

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
    ' This overload always sorts by PosNbr, while the filter-and-sort overload above passes the
    ' caller's sort through unchanged.
    MyBase.New(manager, Nothing, filterExpression, "PosNbr")
  End Sub

  Friend Sub New(ByVal manager As CashDeskManager, _
                 ByVal getList As Func(Of IEnumerable(Of CashJournalDetail)), _
                 ByVal sort As String, ByVal sourceList As CashJournalDetails)
    MyBase.New(manager, getList, sort, sourceList)

  End Sub
  Friend Sub New(ByVal manager As CashDeskManager, _
                 ByVal getList As Func(Of IEnumerable(Of CashJournalDetail)), _
                 ByVal sourceList As CashJournalDetails)
    ' Same as the overload above, except the sort is fixed to PosNbr.
    MyBase.New(manager, getList, "PosNbr", sourceList)

  End Sub
#End Region

#Region "Constructors for related tables"
  Friend Sub New(ByVal manager As CashDeskManager, ByVal cashJournal As CashJournal)
    ' The filter is built by joining strings, putting the journal key's ToString text between
    ' single quotes, for example "([CashJournalKey] = '<guid text>')".
    MyBase.New(manager, _
                filterExpression:="([CashJournalKey] = '" & _
                                  cashJournal.Key.ToString() & "')" _
                )

    ' Only this constructor sets a parent, so CashJournal returns a value, and the key stamping in
    ' InsertItemCore happens, only for collections built here.
    MyBase.SetParentObj("CashJournal", cashJournal)
  End Sub

#Region "Methods"

  ''' <summary>
  ''' Matches on both the position number and the journal key, so the same PosNbr under another
  ''' journal does not count. The check covers loaded items only and returns False on an empty
  ''' collection.
  ''' </summary>
  Public Function ExistsPosNbr(ByVal nbr As Integer, ByVal journalKey As System.Guid) As Boolean
    Return (From itm As CashJournalDetail In Me _
               Where itm.PosNbr = nbr _
              AndAlso itm.CashJournalKey = journalKey _
            ).Count() <> 0
  End Function

#End Region




#End Region

#Region "Related entities "
  ''' <summary>
  ''' Parent ITEM in table: CashJournal (CashJournal). Details positions of cash journal.
  ''' </summary>
  Friend ReadOnly Property CashJournal() As CashJournal
    Get
      Return MyBase.GetParentObj(Of CashJournal)("CashJournal")
    End Get
  End Property


#End Region

  ''' <summary>
  ''' Returns the cash-desk manager instance.
  ''' </summary>
  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf & _
            "Please use the ""Manager"" property from now on!", False)> _
  <ComponentModel.Browsable(False), _
  ComponentModel.ReadOnly(True)> _
  Public ReadOnly Property CashDeskManager() As CashDeskManager
    Get
      Return MyBase.Manager
    End Get
  End Property

#Region "ItemByPk"
  Public Function ItemByPk(ByVal key As System.Guid) As CashJournalDetail
    ' An empty collection returns Nothing at once. Otherwise the result is the first item whose
    ' Key equals the Guid by value through Object.Equals, or Nothing if there is no match.
    Return If(MyBase.Count() > 0, (From itm As CashJournalDetail In Me _
                                      Where Object.Equals(itm.Key, key) _
                                      ).FirstOrDefault(), Nothing)
  End Function

#End Region

  ''' <summary>
  ''' Hier ein neues Element einfügen. Bei Elementposition ist Null der Index vor dem ersten Element.
  ''' </summary>
  Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As CashJournalDetail)
    ' Without a parent journal, or for a Nothing item, the item's existing CashJournalKey is left
    ' untouched before the base insert.
    If item IsNot Nothing AndAlso Me.CashJournal IsNot Nothing Then
      item.CashJournalKey = Me.CashJournal.Key
    End If
    ' The key is set before the base insert, so the item is already linked to the parent journal
    ' when it enters the collection.
    MyBase.InsertItemCore(index, item)

  End Sub

End Class
