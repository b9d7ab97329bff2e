Imports System.Xml.Serialization

<XmlType>
Public Enum ScanAction
    ''' <summary>
    ''' As the first member, None is zero, the default for any unset ScanAction value.
    ''' </summary>
    <XmlEnum>
    None
    <XmlEnum>
    Replaced
    <XmlEnum>
    Removed
    <XmlEnum>
    Added
    <XmlEnum>
    NotFound
    <XmlEnum>
    Cleaned
    <XmlEnum>
    EmptiedOut
    <XmlEnum>
    Manually
End Enum
