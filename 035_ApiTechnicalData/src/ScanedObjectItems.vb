' A typed collection of scanned-object records built on the base Table class. Depending on the
' constructor, it loads all rows, rows matching a filter expression and sort, rows from a supplied
' list, or rows scoped to a parent Device or Protocol. The parent-scoped constructors build a key
' filter and store the parent object. The Device and Protocol properties read that parent back,
' and InsertItemCore uses it to stamp keys onto inserted items. Another constructor builds a
' creator and date-range filter through CreateFilter, while ItemByPk and Find search the loaded
' items in order.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Gallanix.Dal.ExtensionMethods

''' <summary>
''' Table: tblScanedObjectItems
''' Zwischenspeicher für alle gescannten ID's und Backup der überschriebenen Werte. Macht es einfacher diverse Prüfungen durchzuführen.
''' </summary>
<EntityClassMetadata(TableName:="tblScanedObjectItems",
                     DataTableName:="ScanedObjectItems",
                     ConflictOption:=ConflictOption.OverwriteChanges,
                     FilteringOnServer:=True,
                     DefaultSort:="TourSort, DateEditedMobile")>
<DisplayName("Gescannte Behälter")>
<Description("Tabelle: tblScanedObjectItems. Zwischenspeicher für alle gescannten ID's und Backup der überschriebenen Werte. Macht es einfacher diverse Prüfungen durchzuführen.")>
<GridEditable(False)>
Public Class ScanedObjectItems
    Inherits Gallanix.Dal.Table(Of ScanedObjectItem, TechnicalDataManager)

#Region "Constructors"
    Friend Sub New(manager As TechnicalDataManager)
        MyBase.New(manager)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, noLoadData As Boolean)
        MyBase.New(manager, noLoadData)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, filterExpression As String, sort As String)
        MyBase.New(manager, Nothing, filterExpression, sort)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, filterExpression As String)
        ' When no sort is given, the sort falls back to "TourSort, DateEditedMobile", the same
        ' value as the class attribute's DefaultSort.
        MyBase.New(manager, Nothing, filterExpression, "TourSort, DateEditedMobile")
    End Sub
    Friend Sub New(manager As TechnicalDataManager, getList As Func(Of IEnumerable(Of ScanedObjectItem)), sort As String, sourceList As ScanedObjectItems)
        MyBase.New(manager, getList, sort, sourceList)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, getList As Func(Of IEnumerable(Of ScanedObjectItem)), sourceList As ScanedObjectItems)
        MyBase.New(manager, getList, "TourSort, DateEditedMobile", sourceList)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, parentDevice As Device)
        ' The filter keeps only rows whose DeviceKey equals the parent's key, and the parent is
        ' stored under the name "Device" so the Device property and InsertItemCore can read it
        ' back.
        MyBase.New(manager, Nothing, "([DeviceKey] = '" & parentDevice.Key.ToString() & "')", "TourSort, DateEditedMobile")
        Me.SetParentObj(Of Device)("Device", parentDevice)
    End Sub
    Friend Sub New(manager As TechnicalDataManager, parentProtocol As Protocol)
        MyBase.New(manager, Nothing, "([ProtocolKey] = '" & parentProtocol.Key.ToString() & "')", "TourSort, DateEditedMobile")
        Me.SetParentObj(Of Protocol)("Protocol", parentProtocol)
    End Sub
#End Region

#Region "Common Properties"

    Friend ReadOnly Property Device() As Device
        Get
            ' Reads the parent stored by the Device constructor, and InsertItemCore treats a
            ' Nothing result as having no parent device.
            Return Me.GetParentObj(Of Device)("Device")
        End Get
    End Property

    ''' <summary>
    ''' Returns the parent protocol object that was used to request the current ScanedObjectItems.
    ''' Gibt das übergeordnete Protokoll-Objekt zurück, welches verwendet wurde, um die aktuellen ScanedObjectItems anzufordern.
    ''' </summary>
    Friend ReadOnly Property Protocol() As Protocol
        Get
            Return Me.GetParentObj(Of Protocol)("Protocol")
        End Get
    End Property

    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbNewLine _
              & "Please use the ""Manager"" property from now on!")>
    <ComponentModel.Browsable(False), [ReadOnly](True)>
    Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return MyBase.Manager
        End Get
    End Property

#End Region

#Region "Common Methods"

    Public Function ItemByPk(key As Guid) As ScanedObjectItem
        ' Walks the items and compares each Key with the given key through Object.Equals,
        ' returning Nothing when the collection is empty or nothing matches.
        Return If(Me.Count <= 0, Nothing, Me.FirstOrDefault(Function(itm As ScanedObjectItem) Equals(itm.Key, key)))
    End Function

#End Region

    ''' <summary>
    ''' Copies the parent's keys onto each new item before the base insertion, so an item added to a
    ''' device- or protocol-scoped list carries the key its filter selects on, while a Nothing item
    ''' passes through unchanged.
    ''' </summary>
    Protected Overrides Sub InsertItemCore(index As Integer, item As ScanedObjectItem)
        If item IsNot Nothing Then
            If Me.Device IsNot Nothing Then item.DeviceKey = Me.Device.Key
            If Me.Protocol IsNot Nothing Then item.ProtocolKey = Me.Protocol.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

#Region "Lists and Search"

    Friend Sub New(parent As TechnicalDataManager, dateFrom As DateTime, dateTo As DateTime, creator As String)
        ' This constructor sorts by DateEditedMobile first and TourSort second, the reverse of the
        ' other constructors.
        MyBase.New(parent, Nothing, CreateFilter(dateFrom, dateTo, creator), "DateEditedMobile, TourSort")
    End Sub

    ''' <summary>
    ''' Builds a filter on creator and edit date, so a creator of O'Neil produces (Creator =
    ''' 'O''Neil') AND (DateEditedMobile &gt;= '…' AND DateEditedMobile &lt; '…'), and a Nothing
    ''' creator becomes an empty string.
    ''' </summary>
    Private Shared Function CreateFilter(dateFrom As DateTime, dateTo As DateTime, creator As String) As String
        Dim strB As New Text.StringBuilder
        strB.Append("(Creator = '")
        strB.Append(If(creator, String.Empty).Replace("'", "''"))
        strB.Append("') AND ")

        strB.Append("(DateEditedMobile >= '")
        ' The invariant format keeps the filter text independent of the current thread culture.
        strB.Append(dateFrom.ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo))
        strB.Append("' AND ")

        strB.Append("DateEditedMobile < '")
        ' Adding one day and using "<" makes the end date inclusive, so a dateTo at midnight of
        ' day D yields an upper bound at midnight of day D+1, covering every time on day D.
        strB.Append(dateTo.AddDays(1).ToString(System.Globalization.DateTimeFormatInfo.InvariantInfo))
        strB.Append("')")

        Return strB.ToString
    End Function

#End Region

#Region "Expand"

    Public Function Find(protokolKey As Guid, tourKey As Guid, processId As Integer, scanId As String) As ScanedObjectItem
        ' A blank or Nothing scanId, or an empty collection, returns Nothing before any search.
        If String.IsNullOrWhiteSpace(scanId) Then Return Nothing
        If Me.Count = 0 Then Return Nothing
        ' Returns the first item whose protocol, tour and process match exactly and whose ScanId
        ' matches ignoring case, so "abc" finds "ABC".
        Return Me.FirstOrDefault(Function(itm As ScanedObjectItem) itm.ProtocolKey = protokolKey AndAlso
                                                                itm.TourKey = tourKey AndAlso
                                                                itm.ProcessId = processId AndAlso
                                                                String.Equals(itm.ScanId, scanId, StringComparison.OrdinalIgnoreCase))
    End Function

#End Region

End Class
