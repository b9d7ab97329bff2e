Imports System.Xml.Serialization
''' <summary>
''' XmlEnum without a name writes each member by its identifier, so renaming a member makes existing
''' XML fail to deserialize.
''' </summary>
<XmlType()>
Public Enum ScanAction

    ''' <summary>
    ''' None is written as "None", like any other member.
    ''' </summary>
    <XmlEnum()>
    None

    ''' <summary>
    ''' So wurde die Aktion bzw. das Ergbenis meistens im LoadFull angegeben.!!!!!!
    ''' </summary>
    <XmlEnum()>
    Replaced

    ''' <summary>
    ''' Das Gerät wurde entfernt.
    ''' </summary>
    <XmlEnum()>
    Removed

    ''' <summary>
    ''' Das Gerät wurde neu eingelagert.
    ''' </summary>
    <XmlEnum()>
    Added

    ''' <summary>
    ''' Das Gerät wurde am Standort gesucht, aber nicht gefunden.
    ''' </summary>
    <XmlEnum()>
    NotFound

    ''' <summary>
    ''' Das Gerät wurde gereinigt.
    ''' </summary>
    <XmlEnum()>
    Cleaned

    ''' <summary>
    ''' Das Gerät wurde geleert.
    ''' </summary>
    <XmlEnum()>
    EmptiedOut

    <XmlEnum()>
    Manually
End Enum
