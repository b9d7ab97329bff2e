' Adds protocol-related members to TechnicalDataManager and defines the Protocols table
' collection. The manager builds each collection lazily and caches it under a string key through
' GetCollection and SetCollection. RemoveCollection drops a cached collection so the next access
' builds it again. MobileProtocols is filtered by the protocol type row that GetProtocolType finds
' or creates. That row is also stored as the collection's parent object, so items inserted into
' the list receive its type code. The date-and-creator detail list is rebuilt only when one of its
' three arguments differs from the previous call.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel
Imports System.Linq
Imports Ixtelix.Core
Imports Ixtelix.Core.Logging
Imports Ixtelix.Data
Imports Ixtelix.ReportServer.Api
Imports Gallanix.Dal
Partial Public Class TechnicalDataManager

    Public ReadOnly Property MobileProtocols() As Protocols
        Get
            ' The list is created on first access and then reused from the manager's cache until
            ' ResetMobileProtocols removes it; creating it also calls GetProtocolType, which may
            ' insert and save a type row.
            If GetCollection ("MobileProtocols") Is Nothing Then
                SetCollection ("MobileProtocols", New Protocols (Me, GetProtocolType (ProtcolTypeCode.MobileLog)))
            End If

            Return CType(GetCollection ("MobileProtocols"), Protocols)
        End Get
    End Property

    Public Function GetProtocolType (ByVal code as ProtcolTypeCode) As ProtocolType

        ' Zero and negative enum values are rejected before any lookup, so no type row with such a
        ' code is created here.
        If CInt (code) <= 0 Then
            Throw New ArgumentException (TechnicalDataStrings.ErrCodeCanNotZero)
        End If

        ' Finds the first existing type row whose TypeCode equals the numeric value of the enum
        ' member.
        Dim typeItem As ProtocolType = ProtocolTypes.Where (Function(itm) Equals (itm.TypeCode, CInt (code))).FirstOrDefault ()
        
        ' If no row exists yet, one is added with the enum's code and description and saved at
        ' once, so the first call for MobileLog inserts the row and every later call returns it.
        If typeItem Is Nothing Then
            typeItem = ProtocolTypes.AddNew ()
            typeItem.TypeCode = CInt (code)
            typeItem.TypeDesc = Ixtelix.Core.HelperFunctions.GetEnumDescription (code)
            ProtocolTypes.Save (False)
        End If

        Return typeItem
    End Function

    Friend Sub ResetMobileProtocols ()
        ' The second argument is the raise-changed-event flag, as ResetScanedObjectItems names it;
        ' here listeners are notified.
        RemoveCollection ("MobileProtocols", True)
    End Sub
    Friend Sub ResetProtocolDetails ()
        ' Both detail caches are dropped together so that neither keeps serving old rows.
        RemoveCollection ("ProtocolDetails", True)
        RemoveCollection ("ProtocolDetailsByDateRange", True)
    End Sub

    ''' <summary>
    ''' These fields hold the arguments of the last ProtocolDetailsByDateAndCreator call, and the
    ''' cached list is valid only for them. They start as DateTime.MinValue and Nothing.
    ''' </summary>
    Private lastDateFromTCL As DateTime
    Private lastDateToTCL As DateTime
    Private lastCreatorTCL As String
    Public ReadOnly Property ProtocolDetailsByDateAndCreator (ByVal dateFrom As DateTime, ByVal dateTo as DateTime, creator As String) As ProtocolDetails
        Get
            ' Any changed argument drops the cached list without a changed event. For example, the
            ' same dates with another creator discard and rebuild the list, while two identical
            ' calls return the same object.
            If dateFrom <> lastDateFromTCL Then
                lastDateFromTCL = dateFrom
                RemoveCollection ("ProtocolDetailsByDateRange", False)
            End If
            If dateTo <> lastDateToTCL Then
                lastDateToTCL = dateTo
                RemoveCollection ("ProtocolDetailsByDateRange", False)
            End If
            ' VB string comparison treats Nothing and "" as equal, so a first call with an empty
            ' creator keeps the field unchanged; the list is still built below because nothing is
            ' cached yet.
            If creator <> lastCreatorTCL Then
                lastCreatorTCL = creator
                RemoveCollection ("ProtocolDetailsByDateRange", False)
            End If

            ' The list is also built on the first call, or after ResetProtocolDetails has removed
            ' it.
            If GetCollection("ProtocolDetailsByDateRange") Is Nothing Then
                SetCollection("ProtocolDetailsByDateRange", new ProtocolDetails(Me, dateFrom, dateTo, creator))
            End If

            Return CType(GetCollection("ProtocolDetailsByDateRange"), ProtocolDetails)
        End Get
    End Property

End Class

''' <summary>
''' A table of Protocol rows backed by tblProtocols and sorted newest ProtocolDate first by default.
''' The constructors differ in what they pass to the base table: a filter, a sort, or a function
''' yielding the items together with the list they came from.
''' </summary>
<DisplayName("Protokolle")>
<Description("Tabelle: tblProtocols. Table for all types of protocols through the application the actual protocoll will be stored in a overall textfield The protocols could come from conatiner cleaning, invoicing, wehing like in balance, etc.")>
<GridEditableAttribute(False)>
<EntityClassMetadataAttribute(
 TableName:="tblProtocols",
 DataTableName:="Protocols",
 ConflictOption:=System.Data.ConflictOption.OverwriteChanges,
 FilteringOnServer:=True,
 DefaultSort:="ProtocolDate DESC")>
Public Class Protocols
    Inherits Gallanix.Dal.Table (Of Protocol, Api.TechnicalData.TechnicalDataManager)

    Friend Sub New (ByVal manager as TechnicalDataManager)
        MyBase.New (manager)
    End Sub

    ''' <param name="manager">Der Manager.</param>
    ''' <param name="noLoadData">If True, kein Datenzugriff.</param>
    Friend Sub New (manager As TechnicalDataManager, noLoadData As Boolean)
        MyBase.New (manager, noLoadData)
    End Sub

    ''' <param name="manager">Der Manager.</param>
    ''' <param name="filterExpression">Die Filterbedingung. Kann Null (VB: Nothing) sein, um keine Filterbedingung anzugeben.</param>
    ''' <param name="sort">Die Sortierbedingung.</param>
    Friend Sub New (ByVal manager As TechnicalDataManager, ByVal filterExpression As String, ByVal sort As String)
        MyBase.New (manager, Nothing, filterExpression, sort)
    End Sub
    ''' <param name="manager">Der Manager.</param>
    ''' <param name="filterExpression">Die Filterbedingung. Kann Null (VB: Nothing) sein, um keine Filterbedingung anzugeben.</param>
    Friend Sub New (ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
        ' Overloads without an explicit sort use "ProtocolDate DESC", the same as the class
        ' default.
        MyBase.New (manager, Nothing, filterExpression, "ProtocolDate DESC")
    End Sub
    ''' <param name="manager">Der Manager.</param>
    ''' <param name="getList">Funktion, die eine Collection liefert.</param>
    ''' <param name="sort">Die Sortierbedingung.</param>
    ''' <param name="sourceList">Ursprüngliche Collection, von der die Daten stammen.</param>
    Friend Sub New (ByVal manager As TechnicalDataManager, ByVal getList As Func (Of IEnumerable (Of Protocol)), ByVal sort As String, ByVal sourceList As Protocols)
        MyBase.New (manager, getList, sort, sourceList)
    End Sub
    ''' <param name="manager">Der Manager.</param>
    ''' <param name="getList">Funktion, die eine Collection liefert.</param>
    ''' <param name="sourceList">Ursprüngliche Collection, von der die Daten stammen.</param>
    Friend Sub New (ByVal manager As TechnicalDataManager, ByVal getList As Func (Of IEnumerable (Of Protocol)), ByVal sourceList As Protocols)
        MyBase.New (manager, getList, "ProtocolDate DESC", sourceList)
    End Sub

    ''' <summary>
    ''' The filter is built from the type code, so code 3 gives "([ProtocolTypeCode] = 3)". The type
    ''' row is then stored as parent for InsertItemCore, which means typeItem must not be Nothing.
    ''' </summary>
    Friend Sub New (ByVal manager As TechnicalDataManager, ByVal typeItem As ProtocolType)
        MyBase.New (manager, Nothing, "([ProtocolTypeCode] = " & CStr (typeItem.TypeCode) & ")", "ProtocolDate DESC")
        Me.SetParentObj("ProtocolTypeCodeObj", typeItem)
    End Sub

    Friend ReadOnly Property ProtocolTypeCodeObj () As ProtocolType
        Get
            Return GetParentObj(Of ProtocolType) ("ProtocolTypeCodeObj")
        End Get
    End Property

#Region "Properties"
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & ChrW (13) & ChrW (10) & "Please use the ""Manager"" property from now on!")>
    <Browsable(False)>
    <[ReadOnly](True)>
    Public Shadows ReadOnly Property TechnicalDataManager() As TechnicalDataManager
        Get
            Return Manager
        End Get
    End Property

#End Region

#Region "ItemByPk"

    ''' <param name="key">Der Primärschlüssel (ProtocolGuid) des gesuchten Items.</param>
    ''' <returns>Das Objekt oder Nothing, wenn es nicht in der Liste enthalden ist.</returns>
    Public Function ItemByPk(key As Guid) As Protocol
        Dim item As Protocol 
        ' An empty list returns Nothing without scanning. Otherwise the result is the first item
        ' whose Key equals the Guid, or Nothing if none matches.
        If Count <= 0 Then
            item = Nothing
        Else
            item = Enumerable.FirstOrDefault (Me.Where (Function (itm) Equals (itm.Key, key)))
        End If

        Return item
    End Function
#End Region

#Region "InsertItemCore"
    ''' <summary>
    ''' Wird ausgelöst, wenn ein Element der Liste hinzugefügt wird.
    ''' </summary>
    ''' <param name="index">Index, an dem das Element hinzugefügt wird.</param>
    ''' <param name="item">Das neue Element.</param>
    Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As Protocol)

        ' Before the base insert, an item added to a type-bound list takes over that list's type
        ' code, so a row added to MobileProtocols gets the MobileLog code. Lists built without a
        ' type row leave the item's code unchanged.
        If item IsNot Nothing Then
            If ProtocolTypeCodeObj IsNot Nothing Then
                item.ProtocolTypeCode = ProtocolTypeCodeObj.TypeCode
            End If
        End If

        MyBase.InsertItemCore(index, item)
    End Sub
#End Region
End Class
