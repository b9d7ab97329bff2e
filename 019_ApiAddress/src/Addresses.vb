' Holds a typed collection of Address rows from the tblAddresses table, built on the generic Table
' base together with an AddressManager. The constructors decide which rows it holds: all of them,
' none loaded, a filter and sort, a list returned by a delegate, or a filter string built from the
' key of a related address, owner, type or origin. The owner, type and origin constructors also
' record that object as the parent. InsertItemCore reads these parents back through the Friend
' properties and writes their keys onto each inserted item, so the new row matches the
' collection's filter. The lookup methods scan the loaded items one by one.
Imports Api.Common
Imports Api.Common.DataObject
Imports System.Data
Imports Gallanix.Dal
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Linq
Imports Ixtelix.Data
Imports Api.Financial.FinancialManager
Imports System.ComponentModel.DataAnnotations.Schema

''' <summary>
''' Zentrale Adresstabelle aller Adressen (Externen & Internen)
''' </summary>
<EntityClassMetadata(DataTableName:="Addresses", TableName:="tblAddresses", ConflictOption:=ConflictOption.OverwriteChanges, FilteringOnServer:=True, DefaultSort:="Name1, Name2, Name3, InvContactFullName, LocContactFullName")>
<DisplayName("Adressen")>
<Description("Tabelle: tblAddresses. Zentrale Adresstabelle aller Adressen (Externen & Internen)")>
<GridEditable(False)>
Public Class Addresses
    Inherits Table(Of Address, AddressManager)

    Friend sub New(manager as AddressManager)
        MyBase.new(manager)
    End sub

    Friend sub New(manager as AddressManager, noLoadData As Boolean)
        MyBase.new(manager, noLoadData)
    End sub

    Friend sub New(manager as AddressManager, filterExpression As String, sort As String)
        MyBase.new(manager, Nothing, filterExpression, sort)
    End sub

    Friend sub New(manager as AddressManager, filterExpression As String)
        ' Typing Nothing as Object() makes the call bind to the base constructor whose second
        ' parameter is an Object array, not the four-argument overload that takes a delegate.
        MyBase.new(manager, DirectCast(Nothing, Object()), filterExpression, Nothing)
    End sub

    Friend sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of Address)), sort As String, sourceList As Addresses)
        MyBase.new(manager, getList, sort, sourceList)
    End sub
    
    Friend Sub New(manager As AddressManager, getList As Func(Of IEnumerable(Of Address)), sourceList As Addresses)
        MyBase.new(manager, getList, sourceList:=sourceList)
    End Sub
    
    Friend sub New(manager as AddressManager, address As Address)
        ' For a key K the filter reads "(([InvDeliveryAdressKey] = 'K') OR ([SuperiorAdressKey] =
        ' 'K'))", which selects addresses that point to this address in either column. No parent
        ' is recorded here, so inserted items keep their own keys.
        MyBase.new(manager, DirectCast(Nothing, Object()), "(([InvDeliveryAdressKey] = '" & address.Key.ToString() & "') OR ([SuperiorAdressKey] = '" & address.Key.ToString() & "'))", Nothing)
        
    End Sub

    Friend sub New(manager as AddressManager, addressOwner As AddressOwner)
        MyBase.new(manager, DirectCast(Nothing, Object()), "([AdrOwnerKey] = '" & addressOwner.Key.ToString() & "')", Nothing)
        ' Recording the owner lets the AdrOwner property return it, and InsertItemCore then copies
        ' its key onto new items.
        SetParentObj("AdrOwner", addressOwner)
    End sub

    Friend sub New(manager as AddressManager, addressType As AddressType)
        MyBase.new(manager, DirectCast(Nothing, Object()), "([AdrTypeCodeKey] = '" & addressType.Key.ToString() & "')", Nothing)
        SetParentObj("AdrTypeCode", addressType)
    End sub

    Friend sub New(manager as AddressManager, adrOrigin As AdrOrigin)
        MyBase.new(manager, DirectCast(Nothing, Object()), "([AdrOriginKey] = '" & adrOrigin.Key.ToString() & "')", Nothing)
        SetParentObj("AdrOrigin", adrOrigin)
    End sub

    Friend ReadOnly Property AdrOwner As AddressOwner
        Get
            return GetParentObj(Of AddressOwner)()
        End Get
    End Property

    Friend ReadOnly Property AdrTypeCode As AddressType
        Get
            return GetParentObj(Of AddressType)()
        End Get
    End Property

    Friend ReadOnly Property AdrOrigin As AdrOrigin
        Get
            return GetParentObj(Of AdrOrigin)()
        End Get
    End Property
    
    <Browsable(False)>
    <Obsolete("Bitte verwenden Sie ab sofort das Property ""Manager""!" & vbCrLf &
              "Please use the ""Manager"" property from now on!")>
    <[ReadOnly](True)>
    Public ReadOnly Property AddressManager As AddressManager 
        Get
            Return Manager
        End Get
    End Property

    Public Overloads Function Find(key As Guid) As Address
        ' Returns the first item whose key equals the argument, or Nothing if no item matches.
        Return (From itm in Me Where Equals(itm.Key, key)).FirstOrDefault()
    End Function

    Public Overloads Function Find(key As String) As Address
        ' The match is on the Guid's string form and is exact. A braced or upper-case key text
        ' therefore finds nothing.
        Return (From itm In Me Where String.Equals(itm.Key.ToString, key)).FirstOrDefault
    End Function
    
    Public Overloads Function ItemByPk(key As Guid) As Address
        ' On an empty collection this returns Nothing without running the query.
        Return If(Count <= 0, Nothing, (From itm In Me Where Equals(itm.Key, key)).FirstOrDefault)
    End Function

    Public Overloads Function ItemByUk(autoAdressNbr As Integer) As Address
        Return If(Count <= 0, Nothing, (From itm In Me Where Equals(itm.AutoAdressNbr, autoAdressNbr)).FirstOrDefault)
    End Function

    Protected Overrides Sub InsertItemCore(index As Integer, item As Address)
        ' Nothing is handed to the base unchanged, with no keys written.
        If item IsNot Nothing Then
            ' Any owner, type or origin key the item already carried is overwritten by the
            ' parent's key.
            If AdrOwner IsNot Nothing Then item.AdrOwnerKey = AdrOwner.Key
            If AdrTypeCode IsNot Nothing Then item.AdrTypeCodeKey = AdrTypeCode.Key
            If AdrOrigin IsNot Nothing Then item.AdrOriginKey = AdrOrigin.Key
        End If
        MyBase.InsertItemCore(index, item)
    End Sub

End Class
