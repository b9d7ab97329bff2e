Imports System.Xml.Serialization

''' <summary>
''' Read per element by CboItems; XmlIgnore keeps both members out of XML serialization.
''' </summary>
Public Interface IComboBoxSource
    <XmlIgnore()> ReadOnly Property CboValueMember As Object
    <XmlIgnore()> ReadOnly Property CboDisplayMember As String
End Interface
