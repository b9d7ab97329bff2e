' Collects Device rows of tblDevices for the technical-data manager and finds them by name or
' primary key. The constructors forward a manager with an optional filter, sort or item function
' to the base Table. The DigitalType constructor filters on DigitalTypeKey and records the type as
' parent. InsertItemCore then gives every device added to such a list that type's key, and
' DigitalType.Devices builds its list this way.
Imports Api.Common
Imports Api.General
Imports Api.LanguageData
Imports Api.Gm
Imports Api.GoodsMovement
Imports Api.IntraComDataService
Imports Api.ReportServer

Imports Ixtelix.Data
Imports Ixtelix.Data.Utils
Imports Ixtelix.Core

Imports Gallanix.Dal

<System.ComponentModel.DisplayName("Mobilgeräte")>
<System.ComponentModel.Description("Tabelle: tblDevices. Table for defining used devices like mobile scanners, Smartphones, RFID Readers, etc.")>
<GridEditableAttribute(False)>
<EntityClassMetadata(TableName:="tblDevices", DataTableName:="Devices",
	ConflictOption:=System.Data.ConflictOption.OverwriteChanges, FilteringOnServer:=True)>
Public Class Devices
   Inherits Table(Of Device, TechnicalDataManager)


   ''' <summary>
   ''' First device whose DeviceName matches ordinally and case-sensitively, or Nothing; ItemByUk
   ''' gives the same result.
   ''' </summary>
   Public Function FindByName(ByVal deviceName As String) As Device
     Return Me.Where(Function(itm) String.Equals(itm.DeviceName, deviceName)).FirstOrDefault
   End Function


   Friend Sub New(ByVal manager As TechnicalDataManager)
     MyBase.New(manager)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal noLoadData As Boolean)
     MyBase.New(manager, noLoadData)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String, ByVal sort As String)
     MyBase.New(manager, Nothing, filterExpression, sort)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal filterExpression As String)
     MyBase.New(manager, Nothing, filterExpression, "")
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of Device)), ByVal sort As String, ByVal sourceList As Devices)
     MyBase.New(manager, getList, sort, sourceList)
   End Sub

   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal getList As System.Func(Of IEnumerable(Of Device)), ByVal sourceList As Devices)
     MyBase.New(manager, getList, "", sourceList)
   End Sub


   Friend Sub New(ByVal manager As TechnicalDataManager, ByVal digitalType As DigitalType)
     ' The filter uses the type key's default Guid text, like "([DigitalTypeKey] = '<guid>')";
     ' digitalType must not be Nothing.
     MyBase.New(manager, Nothing, "([DigitalTypeKey] = '" & digitalType.Key.ToString() & "')", "")
     Me.SetParentObj(Of DigitalType)("DigitalType", digitalType)
   End Sub

   ''' <summary>Falls die Tabelle über Beziehungen geladen wird, kann hier auf das Eltern-Element zugegriffen werden.</summary>
   Friend ReadOnly Property DigitalType() As DigitalType
     Get
       ' Nothing unless the list was built through the DigitalType constructor.
       Return Me.GetParentObj(Of DigitalType)("DigitalType")
     End Get
   End Property


	<System.ObsoleteAttribute("Bitte verwenden Sie ab sofort das Property ""Manager""!" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please use the ""Manager"" property from now on!", False)>
	<System.ComponentModel.Browsable(False)>
	<System.ComponentModel.ReadOnly(True)>
	Public ReadOnly Property TechnicalDataManager() As TechnicalDataManager
		Get
       Return Me.Manager
		End Get
	End Property


	' READ BY PK
	''' <summary> Read item by Primary Key using the list </summary>
   Public Function ItemByPk(ByVal key As System.Guid) As Device
     ' Returns Nothing for an empty list, otherwise the first device with an equal Key.
     Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.Key, key)).FirstOrDefault)
	End Function


	' READ BY UK or IDX
   Public Function ItemByUk(ByVal deviceName As String) As Device
     ' Equals on two strings compares ordinally, so this matches FindByName, apart from returning
     ' Nothing at once on an empty list.
     Return If(Me.Count <= 0, Nothing, Me.Where(Function(itm) Equals(itm.DeviceName, deviceName)).FirstOrDefault)
	End Function


	' NEW
	Protected Overrides Sub InsertItemCore(ByVal index As Integer, ByVal item As Device)
     ' Devices added to a type's list get that type's key before the base insert, replacing any
     ' key they had.
     If item IsNot Nothing AndAlso Me.DigitalType IsNot Nothing Then
       item.DigitalTypeKey = Me.DigitalType.Key
     End If
		MyBase.InsertItemCore(index, item)
	End Sub

End Class
