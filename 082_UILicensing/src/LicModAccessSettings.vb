' Defines XML-serializable containers. LicModAccessSettings holds a list of system modules and a
' list of module access entries, and SysModuleSerializable copies the number, name and two
' inactive flags of a SystemModule. XmlAttribute writes each property as an XML attribute, and the
' parameterless constructor lets XmlSerializer create instances.
Imports System.Collections.Generic
Imports System.Xml.Serialization

<Serializable()>
Public Class LicModAccessSettings
#Region "Properties"
	Public Property SysModules As New List(Of SysModuleSerializable)
	Public Property LicModAccesses As New List(Of LicModAccessSerializable)
#End Region
End Class

#Region "SysModuleSerializable"
<Serializable()>
Public Class SysModuleSerializable
#Region "Properties"
	<XmlAttribute()>
	Public Property ModuleNbr As Integer
	<XmlAttribute()>
	Public Property ModulName As String
	<XmlAttribute()>
	Public Property InactiveDisposalApp As Boolean
	<XmlAttribute()>
	Public Property InactiveInvoicingApp As Boolean
#End Region

#Region "Constructors"
	Public Sub New()

	End Sub

	Public Sub New(SysModule As Api.AppSettings.SystemModule)
		ModuleNbr = SysModule.ModuleNbr
		ModulName = SysModule.ModulName
		ModulName = SysModule.ModulName
		InactiveDisposalApp = SysModule.InactiveDisposalApp
		InactiveInvoicingApp = SysModule.InactiveInvoicingApp
	End Sub
#End Region
End Class
#End Region
