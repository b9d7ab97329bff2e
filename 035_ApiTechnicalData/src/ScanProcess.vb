Imports System.Xml.Serialization

''' <summary>
''' Members serialize by their identifiers, so renaming one breaks reading existing XML. Reordering
''' does not affect the XML.
''' </summary>
<XmlType()>
Public Enum ScanProcess


    <XmlEnum()>
    None

    ''' <summary>
    ''' Einlagern, da die Exalog-Sitzung gestartet wurde.
    ''' </summary>
    <XmlEnum()>
    LoadEmpty

    ''' <summary>
    ''' Leeren und Entnehmen, da die Exalog-Sitzung beendet wird.
    ''' </summary>
    <XmlEnum()>
    UnloadEmpty

    <XmlEnum()>
    LoadFull

    ''' <summary>
    ''' Objekt, BWAS oder Partnerunternehmen (häufig auch Doppelbezeichnungen bei Objekt und Standort) 
    ''' </summary>
    <XmlEnum()>
    Location

    ''' <summary>
    ''' Leeren und entfernen, um die Geräte komplett aus dem Betriebsstoffautomaten zu entfernen.
    ''' </summary>
    <XmlEnum()>
    UnloadFull

    <XmlEnum()>
    CleaningOnly

End Enum
