' Wraps one row of the tblJournalized table as an object owned by a CashDeskManager. The row holds
' a cash desk journalization: its number, date and device, the totals, and counts of notes and
' coins. Each column property reads or writes the row through GetRowValue and SetRowValue of the
' DataRowObject base, passing a fallback value where one is given. Related objects are built on
' first access and cached under a string key through GetRelObject and SetRelObject, so later
' accesses reuse them. The manager is the shared state: the device lookup and the next-number
' search go through it and give up when it is Nothing. The attributes on each property set display
' names, order, grid visibility, search and key metadata; they add no logic to this class.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

Imports Ixtelix.Core
Imports Ixtelix.Data

' Klasse zur Aufnahme eines Datensatzes, entspricht Tabelle tblJournalized
<DisplayName("Journalisierungsdaten")>
<Description("Tabelle: tblJournalized. Table of the record with the journalization infos")>
<GridEditable(True)>
<EntityClassMetadata(TableName:="tblJournalized", DataTableName:="Journalized", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Journalized
  Inherits DataRowObject(Of Api.CashDesk.CashDeskManager)

  ''' <summary>
  ''' Shows the record by the user who last saved it. Through the UserEdited getter this yields
  ''' "sys" whenever GetRowValue uses its fallback.
  ''' </summary>
  Public Overrides Function ToString() As String
    Return Me.UserEdited
  End Function

  ''' <summary>
  ''' Accepts every record unconditionally. No column, including JournalNumber or the totals, is
  ''' checked here before saving.
  ''' </summary>
  Protected Overrides Function Validating() As Boolean
    Return True
  End Function

  ' no references to child objects
  Protected Overrides Function DeleteReferenceData() As Boolean
    ' Returning True reports success with nothing done, so this class removes no other rows when a
    ' journalization is deleted.
    Return True
  End Function

  ''' <summary>
  ''' Likewise reports success without saving any related rows, so the cached CashJournals and
  ''' CashDevice objects are not written from here.
  ''' </summary>
  Protected Overrides Function SaveReferenceData() As Boolean
    Return True
  End Function

  ' provides the first journalized number, starting at 0, that does not yet exist in the table
  Public Function GetNextJournalizedNbr() As Integer
    ' The search starts at 0, so an empty table and a missing manager both yield 0.
    Dim lNextNbr As Integer = 0
    ' Without a manager there is no collection to ask, so 0 is returned even if numbers already
    ' exist in the table.
    If Me.Manager Is Nothing Then Return lNextNbr
    ' Probes each candidate in turn and stops at the first gap, not after the highest number. With
    ' 0, 1 and 3 present, 0 and 1 are found, 2 is not, and 2 is returned. The cost grows with the
    ' run of consecutive numbers that starts at 0.
    While Me.Manager.Journalizeds.ExistsJournalizedNbr(lNextNbr)
      lNextNbr += 1
    End While
    ' The number is only returned and is not written to JournalNumber or stored anywhere. Two
    ' calls made before either record is saved therefore give the same value, so assign it and
    ' save before asking again.
    Return lNextNbr
  End Function

  ' Relationen
  ' Relation zur Tabelle V_CashJournals (CashJournals)
  <DisplayName("Kassenjournal")>
  <Browsable(False)>
  Public ReadOnly Property CashJournals As CashJournals
    Get
      ' Creates the journal collection on first access and caches it under the key "CashJournals".
      ' Unlike CashDevice, this happens even when Manager is Nothing.
      If GetRelObject(Of Api.CashDesk.CashJournals)("CashJournals") Is Nothing Then
        ' Hands both the manager and this record to the collection's constructor, so the
        ' collection is built for this particular journalization.
        SetRelObject("CashJournals", New Api.CashDesk.CashJournals(Me.Manager, Me))
      End If
      ' Read back from the cache, so every later access returns the same instance instead of
      ' building a new one.
      Return GetRelObject(Of Api.CashDesk.CashJournals)("CashJournals")
    End Get
  End Property

  ' Felder der Objektklasse (Columns of tblJournalized table)
  ' Key (PK)
  <DisplayName("Key")>
  <Description("Feld: Key. <caption=Key> <fielduse=hidden> <prompt=> <sort=1>")>
  <Display(Name:="Key", ShortName:="Key", Order:=1, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Key", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True, IsPrimaryKey:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(False)>
  Public ReadOnly Property Key As System.Guid
    Get
      ' Primary key with no setter, so this class only ever reads it.
      Return GetRowValue(Of System.Guid)("Key")
    End Get
  End Property

  ' JournalNumber
  <DisplayName("Journalisierungsnummer")>
  <Description("Feld: JournalNumber. Incremental number of journalization <caption=Journalisierungsnummer> <fielduse=view> <prompt=Nummer der Journalisierung> <sort=2>")>
  <Display(Name:="Journalisierungsnummer", Description:="Incremental number of journalization", ShortName:="Journalisierungsnummer", Prompt:="Nummer der Journalisierung", Order:=2, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="JournalNumber", Usage:=Usage.View, IsUnique:=True)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property JournalNumber As Integer
    Get
      ' Falls back to 0 when the row gives no value. The IsUnique metadata marks the column as
      ' unique, and GetNextJournalizedNbr supplies a value not yet in use.
      Return GetRowValue(Of Integer)("JournalNumber", 0)
    End Get
    Set(value As Integer)
      ' Written as given and not checked for uniqueness here, so choose the value with
      ' GetNextJournalizedNbr before setting it.
      SetRowValue(Of Integer)("JournalNumber", value)
    End Set
  End Property

  ' JournalizeDate
  <DisplayName("Journalisierungsdatum")>
  <Description("Feld: JournalizeDate. journalization date <caption=Journalisierungsdatum> <fielduse=view> <prompt=Datum der Journalisierung> <sort=3>")>
  <Display(Name:="Journalisierungsdatum", Description:="journalization date", ShortName:="Journalisierungsdatum", Prompt:="Datum der Journalisierung", Order:=3, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="JournalizeDate", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property JournalizeDate As Date
    Get
      ' Returns 1900-01-01 00:00 as the fallback when the row has no date, so callers get that
      ' value instead of Nothing and must treat it as "not set".
      Return GetRowValue(Of Date)("JournalizeDate", New Date(1900, 1, 1, 0, 0, 0))
    End Get
    Set(value As Date)
      SetRowValue(Of Date)("JournalizeDate", value)
    End Set
  End Property

  ' CashDeviceKey
  <DisplayName("Kasse")>
  <Description("Feld: CashDeviceKey. Key to cashdevice <caption=Kasse> <fielduse=view> <prompt=Name der Kass des Journals> <sort=4>")>
  <Display(Name:="Kasse", Description:="Key to cashdevice", ShortName:="Kasse", Prompt:="Name der Kass des Journals", AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.View, NoSearch:=True, NoFilter:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key")>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(False)>
  Public Property CashDeviceKey As System.Guid
    Get
      ' The raw foreign key into tblCashDevice is hidden from generated fields. The CashDevice
      ' property below presents the same column at Order 4 instead.
      Return GetRowValue(Of System.Guid)("CashDeviceKey")
    End Get
    Set(value As System.Guid)
      ' The third argument is "CashDevice", the same key that the CashDevice getter caches under,
      ' which ties a change of this key to that cached relation.
      Me.SetRowValue(Of System.Guid)("CashDeviceKey", value, "CashDevice")
    End Set
  End Property

  ' CashDevice
  <DisplayName("Kasse")>
  <Description("Feld: CashDeviceKey. Key to cashdevice <caption=Kasse> <fielduse=view> <prompt=Name der Kass des Journals> <sort=4>")>
  <Display(Name:="Kasse", Description:="Key to cashdevice", ShortName:="Kasse", Prompt:="Name der Kass des Journals", Order:=4, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="CashDeviceKey", Usage:=Usage.View, NoSearch:=True, IsForeignKey:=True, PkTableName:="tblCashDevice", PkFieldName:="Key")>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public ReadOnly Property CashDevice As CashDevice
    Get
      ' Looks the device up only while nothing is cached under "CashDevice". If FindItem finds no
      ' match, nothing usable is cached, so the lookup runs again on each access.
      If GetRelObject(Of Api.CashDesk.CashDevice)("CashDevice") Is Nothing Then
        ' Returns Nothing without caching anything, so a later access made once a manager exists
        ' retries the lookup.
        If Me.Manager Is Nothing Then Return Nothing
        ' Searches the manager's CashDevices for the item whose Key field equals CashDeviceKey.
        SetRelObject("CashDevice", Me.Manager.CashDevices.FindItem("Key", CashDeviceKey))
      End If
      Return GetRelObject(Of Api.CashDesk.CashDevice)("CashDevice")
    End Get
  End Property

  ' InitialAmt
  <DisplayName("Initialbetrag")>
  <Description("Feld: InitialAmt. Initialamount <caption=Initialbetrag> <fielduse=view> <prompt=Initialbetrag in der Kasse> <sort=5>")>
  <Display(Name:="Initialbetrag", Description:="Initialamount", ShortName:="Initialbetrag", Prompt:="Initialbetrag in der Kasse", Order:=5, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="InitialAmt", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property InitialAmt As Single
    Get
      ' The amounts from InitialAmt through TotCashNew are Single values with 0 as fallback.
      ' Single holds about seven significant digits, so large sums can show rounding.
      Return GetRowValue(Of Single)("InitialAmt", 0)
    End Get
    Set(value As Single)
      ' Written unchanged; no setter in this class recalculates any of the other totals.
      SetRowValue(Of Single)("InitialAmt", value)
    End Set
  End Property

  ' TotJournal
  <DisplayName("Journalbetrag")>
  <Description("Feld: TotJournal. Total journal amount <caption=Journalbetrag> <fielduse=view> <prompt=Total aller Journaleinträge> <sort=6>")>
  <Display(Name:="Journalbetrag", Description:="Total journal amount", ShortName:="Journalbetrag", Prompt:="Total aller Journaleinträge", Order:=6, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TotJournal", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property TotJournal As Single
    Get
      ' TotJournal, TotCash, TotDiff, TotWithdrawal and TotCashNew are each stored as given. No
      ' property here computes one from another, so the caller keeps them consistent.
      Return GetRowValue(Of Single)("TotJournal", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TotJournal", value)
    End Set
  End Property

  ' TotCash
  <DisplayName("Kassentotal")>
  <Description("Feld: TotCash. Total cash <caption=Kassentotal> <fielduse=view> <prompt=Totalbetrag in Kasse> <sort=7>")>
  <Display(Name:="Kassentotal", Description:="Total cash", ShortName:="Kassentotal", Prompt:="Totalbetrag in Kasse", Order:=7, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TotCash", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property TotCash As Single
    Get
      Return GetRowValue(Of Single)("TotCash", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TotCash", value)
    End Set
  End Property

  ' TotDiff
  <DisplayName("Kassendifferenz")>
  <Description("Feld: TotDiff. Total diff cash <caption=Kassendifferenz> <fielduse=view> <prompt=Kassendifferenz> <sort=8>")>
  <Display(Name:="Kassendifferenz", Description:="Total diff cash", ShortName:="Kassendifferenz", Prompt:="Kassendifferenz", Order:=8, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TotDiff", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property TotDiff As Single
    Get
      ' TotDiff is not derived from TotCash and TotJournal in this class; it holds whatever value
      ' was last set.
      Return GetRowValue(Of Single)("TotDiff", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TotDiff", value)
    End Set
  End Property

  ' TotWithdrawal
  <DisplayName("Total Kassenentnahme")>
  <Description("Feld: TotWithdrawal. Tota withdrawal of cash <caption=Total Kassenentnahme> <fielduse=view> <prompt=Totalbetrag der Kasse entnommen> <sort=9>")>
  <Display(Name:="Total Kassenentnahme", Description:="Tota withdrawal of cash", ShortName:="Total Kassenentnahme", Prompt:="Totalbetrag der Kasse entnommen", Order:=9, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TotWithdrawal", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property TotWithdrawal As Single
    Get
      Return GetRowValue(Of Single)("TotWithdrawal", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TotWithdrawal", value)
    End Set
  End Property

  ' TotCashNew
  <DisplayName("Kasensaldo neu")>
  <Description("Feld: TotCashNew. Total new cash amount <caption=Kasensaldo neu> <fielduse=view> <prompt=Neuer Kasensaldo> <sort=10>")>
  <Display(Name:="Kasensaldo neu", Description:="Total new cash amount", ShortName:="Kasensaldo neu", Prompt:="Neuer Kasensaldo", Order:=10, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="TotCashNew", Usage:=Usage.View)>
  <System.ComponentModel.DataAnnotations.Editable(False)>
  <Browsable(True)>
  Public Property TotCashNew As Single
    Get
      ' Editable(False) affects only generated editors. The setter is public, so code can still
      ' assign the value.
      Return GetRowValue(Of Single)("TotCashNew", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("TotCashNew", value)
    End Set
  End Property

  ' Amt1000
  <DisplayName("Anzahl Banknoten 1000")>
  <Description("Feld: Amt1000. Number of Banknotes <caption=Anzahl Banknoten 1000> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=11>")>
  <Display(Name:="Anzahl Banknoten 1000", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 1000", Prompt:="Anzahl gezählte Banknoten", Order:=11, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt1000", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt1000 As Integer?
    Get
      ' The note counts are nullable. The getter passes 0 as its fallback, while the setter hands
      ' Nothing through to SetRowValue unchanged.
      Return GetRowValue(Of Integer?)("Amt1000", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt1000", value)
    End Set
  End Property

  ' Amt200
  <DisplayName("Anzahl Banknoten 200")>
  <Description("Feld: Amt200. Number of Banknotes <caption=Anzahl Banknoten 200> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=12>")>
  <Display(Name:="Anzahl Banknoten 200", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 200", Prompt:="Anzahl gezählte Banknoten", Order:=12, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt200", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt200 As Integer?
    Get
      ' The note and coin counts are hidden from generated fields, search and filter, yet are
      ' Browsable and Editable. They are therefore reached by explicit binding rather than through
      ' the generated grid.
      Return GetRowValue(Of Integer?)("Amt200", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt200", value)
    End Set
  End Property

  ' Amt100
  <DisplayName("Anzahl Banknoten 100")>
  <Description("Feld: Amt100. Number of Banknotes <caption=Anzahl Banknoten 100> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=13>")>
  <Display(Name:="Anzahl Banknoten 100", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 100", Prompt:="Anzahl gezählte Banknoten", Order:=13, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt100", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt100 As Integer?
    Get
      Return GetRowValue(Of Integer?)("Amt100", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt100", value)
    End Set
  End Property

  ' Amt50
  <DisplayName("Anzahl Banknoten 50")>
  <Description("Feld: Amt50. Number of Banknotes <caption=Anzahl Banknoten 50> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=14>")>
  <Display(Name:="Anzahl Banknoten 50", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 50", Prompt:="Anzahl gezählte Banknoten", Order:=14, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt50", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt50 As Integer?
    Get
      Return GetRowValue(Of Integer?)("Amt50", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt50", value)
    End Set
  End Property

  ' Amt20
  <DisplayName("Anzahl Banknoten 20")>
  <Description("Feld: Amt20. Number of Banknotes <caption=Anzahl Banknoten 20> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=15>")>
  <Display(Name:="Anzahl Banknoten 20", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 20", Prompt:="Anzahl gezählte Banknoten", Order:=15, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt20", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt20 As Integer?
    Get
      Return GetRowValue(Of Integer?)("Amt20", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt20", value)
    End Set
  End Property

  ' Amt10
  <DisplayName("Anzahl Banknoten 10")>
  <Description("Feld: Amt10. Number of Banknotes <caption=Anzahl Banknoten 10> <fielduse=hidden> <prompt=Anzahl gezählte Banknoten> <sort=16>")>
  <Display(Name:="Anzahl Banknoten 10", Description:="Number of Banknotes", ShortName:="Anzahl Banknoten 10", Prompt:="Anzahl gezählte Banknoten", Order:=16, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Amt10", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Amt10 As Integer?
    Get
      Return GetRowValue(Of Integer?)("Amt10", 0)
    End Get
    Set(value As Integer?)
      SetRowValue(Of Integer?)("Amt10", value)
    End Set
  End Property

  ' Coins5
  <DisplayName("Anzahl 5-liber")>
  <Description("Feld: Coins5. Number of Coins of 5 <caption=Anzahl 5-liber> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=17>")>
  <Display(Name:="Anzahl 5-liber", Description:="Number of Coins of 5", ShortName:="Anzahl 5-liber", Prompt:="Anzahl gezählte Geldstücke", Order:=17, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins5", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins5 As Single
    Get
      ' The coin counts use Single rather than the nullable Integer of the note counts, so they
      ' have no empty state and fall back to 0.
      Return GetRowValue(Of Single)("Coins5", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins5", value)
    End Set
  End Property

  ' Coins2
  <DisplayName("Anzahl 2")>
  <Description("Feld: Coins2. Number of Coins of 5 <caption=Anzahl 2> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=18>")>
  <Display(Name:="Anzahl 2", Description:="Number of Coins of 5", ShortName:="Anzahl 2", Prompt:="Anzahl gezählte Geldstücke", Order:=18, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins2", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins2 As Single
    Get
      Return GetRowValue(Of Single)("Coins2", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins2", value)
    End Set
  End Property

  ' Coins1
  <DisplayName("Anzahl 1")>
  <Description("Feld: Coins1. Number of Coins of 5 <caption=Anzahl 1> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=19>")>
  <Display(Name:="Anzahl 1", Description:="Number of Coins of 5", ShortName:="Anzahl 1", Prompt:="Anzahl gezählte Geldstücke", Order:=19, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins1", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins1 As Single
    Get
      Return GetRowValue(Of Single)("Coins1", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins1", value)
    End Set
  End Property

  ' Coins05
  <DisplayName("Anzahl 0.5")>
  <Description("Feld: Coins05. Number of Coins of 5 <caption=Anzahl 0.5> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=20>")>
  <Display(Name:="Anzahl 0.5", Description:="Number of Coins of 5", ShortName:="Anzahl 0.5", Prompt:="Anzahl gezählte Geldstücke", Order:=20, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins05", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins05 As Single
    Get
      Return GetRowValue(Of Single)("Coins05", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins05", value)
    End Set
  End Property

  ' Coins02
  <DisplayName("Anzahl 0.2")>
  <Description("Feld: Coins02. Number of Coins of 5 <caption=Anzahl 0.2> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=21>")>
  <Display(Name:="Anzahl 0.2", Description:="Number of Coins of 5", ShortName:="Anzahl 0.2", Prompt:="Anzahl gezählte Geldstücke", Order:=21, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins02", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins02 As Single
    Get
      Return GetRowValue(Of Single)("Coins02", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins02", value)
    End Set
  End Property

  ' Coins01
  <DisplayName("Anzahl 0.1")>
  <Description("Feld: Coins01. Number of Coins of 5 <caption=Anzahl 0.1> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=22>")>
  <Display(Name:="Anzahl 0.1", Description:="Number of Coins of 5", ShortName:="Anzahl 0.1", Prompt:="Anzahl gezählte Geldstücke", Order:=22, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins01", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins01 As Single
    Get
      Return GetRowValue(Of Single)("Coins01", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins01", value)
    End Set
  End Property

  ' Coins005
  <DisplayName("Anzahl 0.05")>
  <Description("Feld: Coins005. Number of Coins of 5 <caption=Anzahl 0.05> <fielduse=hidden> <prompt=Anzahl gezählte Geldstücke> <sort=23>")>
  <Display(Name:="Anzahl 0.05", Description:="Number of Coins of 5", ShortName:="Anzahl 0.05", Prompt:="Anzahl gezählte Geldstücke", Order:=23, AutoGenerateField:=False, AutoGenerateFilter:=False)>
  <EntityMemberMetadata(FieldName:="Coins005", Usage:=Usage.Hidden, NoSearch:=True, NoFilter:=True)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public Property Coins005 As Single
    Get
      Return GetRowValue(Of Single)("Coins005", 0)
    End Get
    Set(value As Single)
      SetRowValue(Of Single)("Coins005", value)
    End Set
  End Property

  ' DateEdited
  <DisplayName("Speicherungsdatum")>
  <Description("Feld: DateEdited. Date saved <caption=Speicherungsdatum> <fielduse=edit> <promp=Datum gespeichert> <sort=25>")>
  <Display(Name:="Speicherungsdatum", Description:="Date saved", ShortName:="Speicherungsdatum", Order:=25, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="DateEdited", Usage:=Usage.Edit)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property DateEdited As Date
    Get
      ' There is no setter, so DateEdited is only read here; it uses the same 1900-01-01 fallback
      ' as JournalizeDate.
      Return GetRowValue(Of Date)("DateEdited", New Date(1900, 1, 1, 0, 0, 0))
    End Get
  End Property

  ' UserEdited
  <DisplayName("Benutzer")>
  <Description("Feld: UserEdited. User edited <caption=Benutzer> <fielduse=edit> <promp=Benutzername Speicherung> <sort=26>")>
  <Display(Name:="Benutzer", Description:="User edited", ShortName:="Benutzer", Order:=26, AutoGenerateField:=True, AutoGenerateFilter:=True)>
  <EntityMemberMetadata(FieldName:="UserEdited", Usage:=Usage.Edit, MaxLength:=25)>
  <System.ComponentModel.DataAnnotations.Editable(True)>
  <Browsable(True)>
  Public ReadOnly Property UserEdited As String
    Get
      ' Read-only here and capped at 25 characters by its metadata. "sys" is the fallback value,
      ' which ToString also shows.
      Return GetRowValue(Of String)("UserEdited", "sys")
    End Get
  End Property

  ' Hilfsobjekte

  <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine &
            "Please use the ""Manager"" property from now on!", False)>
  <Browsable(False)>
  <[ReadOnly](True)>
  Public ReadOnly Property CashDeskManager() As Api.CashDesk.CashDeskManager
    Get
      ' Alias for the older name that returns the same Manager. Because Obsolete is given False,
      ' using it produces a compiler warning, not an error.
      Return Me.Manager
    End Get
  End Property

  <Browsable(True)>
  <[ReadOnly](True)>
  Public ReadOnly Property Myself() As Api.CashDesk.Journalized
    Get
      ' Returns the instance itself, so a property path that ends in Myself resolves to the whole
      ' record.
      Return Me
    End Get
  End Property

End Class
