Imports System.Xml.Serialization

<XmlType>
Public Enum ScanProcess
    <XmlEnum>
    None
    ''' <summary>
    ''' Each XmlEnum without a name serializes under the member name, such as LoadEmpty.
    ''' </summary>
    <XmlEnum>
    LoadEmpty
    <XmlEnum>
    UnloadEmpty
    <XmlEnum>
    LoadFull
    <XmlEnum>
    Location
    <XmlEnum>
    UnloadFull
    <XmlEnum>
    CleaningOnly
End Enum
