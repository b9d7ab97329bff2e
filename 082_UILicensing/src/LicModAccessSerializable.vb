Imports Api.Licensing

''' <summary>
''' Marked for runtime serialization, and every property carries XmlAttribute, so XML serialization
''' writes each value as an attribute of one element instead of as child elements.
''' </summary>
<Serializable()>
Public Class LicModAccessSerializable
    Public Sub New(LicModAccess As Api.Licensing.LicenseModuleAccess)
        MyBase.New()
        Me.AppType = LicModAccess.AppType
        Me.ModuleNbr = LicModAccess.ModuleNbr
        Me.UiIdentification = LicModAccess.UiIdentification
        Me.UiObjType = LicModAccess.UiObjType
        Me.Access = LicModAccess.Access
        Me.Key = LicModAccess.Key
        Me.MenuName = LicModAccess.MenuName
        Me.SortOrder = LicModAccess.SortOrder
        ' SortOrderMenu is nullable on the source, and an empty value becomes 0 here, so a stored
        ' 0 cannot be told apart from a missing one.
        Me.SortOrderMenu = LicModAccess.SortOrderMenu.GetValueOrDefault()
    End Sub

    ''' <summary>
    ''' The empty constructor lets XmlSerializer create the instance before it fills in the
    ''' properties during deserialization.
    ''' </summary>
    Public Sub New()

    End Sub

    <Xml.Serialization.XmlAttribute()>
    Public Property Key As Guid

    <Xml.Serialization.XmlAttribute()>
    Public Property AppType As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property ModuleNbr As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property UiIdentification As String

    <Xml.Serialization.XmlAttribute()>
    Public Property UiObjType As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property Access As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property SortOrder As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property SortOrderMenu As Integer

    <Xml.Serialization.XmlAttribute()>
    Public Property MenuName As String

End Class
