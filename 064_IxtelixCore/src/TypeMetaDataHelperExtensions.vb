Imports System.Runtime.CompilerServices
Imports System.ComponentModel

''' <summary>
''' Erweiterungsmethoden für MetaDatenHelper
''' </summary>
''' <history><version date="15.01.2016">Erstversion</version></history>
Public Module TypeMetaDataHelperExtensions
    ''' <summary>
    ''' Prüft ob die Property im Designer sichtbar sein soll.
    ''' </summary>
    ''' <param name="propertyDescriptor">Deskriptor der Property</param>
    ''' <returns>True, wenn Browsable</returns>
    ''' <remarks>per Default wird Browsable als True betrachtet (default: True)</remarks>
    ''' <history>
    ''' <version date="15.01.2016">Erstversion</version>
    ''' </history>
    <Extension()>
    Public Function IsBrowsable(propertyDescriptor As PropertyDescriptor) As Boolean

        If propertyDescriptor Is Nothing Then Throw New ArgumentNullException("propertyDescriptor")

        Dim attrib = TryCast(propertyDescriptor.Attributes(GetType(BrowsableAttribute)), BrowsableAttribute)

        Return If(attrib Is Nothing, False, attrib.Browsable)

    End Function

    ''' <summary>
    ''' Prüft ob die Property im Designer sichtbar sein soll.
    ''' </summary>
    ''' <param name="propertyInfo">Deskriptor der Property</param>
    ''' <returns>True, wenn Browsable</returns>
    ''' <remarks>per Default wird Browsable als True betrachtet (default: True)</remarks>
    ''' <exception cref="ArgumentNullException">Parameter darf nicht Nothing sein</exception>
    ''' <history>
    ''' <version date="21.10.2016">Erstversion</version>
    ''' </history>
    <Extension()>
    Public Function IsBrowsable(propertyInfo As Reflection.PropertyInfo) As Boolean

        If propertyInfo Is Nothing Then Throw New ArgumentNullException("propertyInfo")

        Dim attrib = GetCustomAttribute(Of BrowsableAttribute)(propertyInfo)
        Return If(attrib Is Nothing, True, attrib.Browsable)

    End Function

    ''' <summary>
    ''' Prüft ob die Property ReadOnly ist.
    ''' </summary>
    ''' <param name="propertyDescriptor">Deskriptor der Property</param>
    ''' <returns>False, wenn nichts definiert, sonst True oder False</returns>
    ''' <history>
    ''' <version date="15.01.2016">Erstversion</version>
    ''' </history>
    <Extension()>
    Public Function IsReadOnly(propertyDescriptor As PropertyDescriptor) As Boolean

        If propertyDescriptor Is Nothing Then Throw New ArgumentNullException("propertyDescriptor")

        Dim attrib = TryCast(propertyDescriptor.Attributes(GetType(ReadOnlyAttribute)), ReadOnlyAttribute)

        Return If(attrib Is Nothing, False, attrib.IsReadOnly)

    End Function

    <Extension()>
    Public Function GetDefaultValue(propertyDescriptor As PropertyDescriptor) As Object

        If propertyDescriptor Is Nothing Then Throw New ArgumentNullException("propertyDescriptor")

        Dim attrib = TryCast(propertyDescriptor.Attributes(GetType(DefaultValueAttribute)), DefaultValueAttribute)

        Return If(attrib Is Nothing, Nothing, attrib.Value)

    End Function

    <Extension()>
    Public Function GetSRDisplayName(propertyDescriptor As PropertyDescriptor) As String

        If propertyDescriptor Is Nothing Then Throw New ArgumentNullException("propertyDescriptor")

        Dim attrib = TryCast(propertyDescriptor.Attributes(GetType(SRDisplayNameAttribute)), SRDisplayNameAttribute)

        Return If(attrib Is Nothing, Nothing, attrib.DisplayName)

    End Function

    <Extension()>
    Public Function GetSRDescription(propertyDescriptor As PropertyDescriptor) As String

        If propertyDescriptor Is Nothing Then Throw New ArgumentNullException("propertyDescriptor")

        Dim attrib = TryCast(propertyDescriptor.Attributes(GetType(SRDescriptionAttribute)), SRDescriptionAttribute)

        Return If(attrib Is Nothing, Nothing, attrib.Description)

    End Function

    <Extension()>
    Public Function GetBrowsableProperties(type As Type) As Reflection.PropertyInfo()

        If type Is Nothing Then Throw New ArgumentNullException("type")

        If type.GetProperties.Count <= 0 Then Return Nothing

        Return (From itm In type.GetProperties Where IsBrowsable(itm)).ToList.ToArray

    End Function

    Private Function GetCustomAttribute(Of T As Attribute)(propertyInfo As Reflection.PropertyInfo) As T

        If propertyInfo Is Nothing Then Throw New ArgumentNullException("propertyInfo")

        Dim attributes = propertyInfo.GetCustomAttributes(True)

        If attributes Is Nothing Then Return Nothing

        If attributes.Length <= 0 Then Return Nothing

        Return TryCast((From itm In attributes Where itm.GetType Is GetType(T)).FirstOrDefault, T)

    End Function
End Module
