Imports System.ComponentModel
Imports System.Xml.Serialization

<XmlType("DependencyUpdateAction")>
Public Enum DependencyUpdateAction
    <Description("Nicht löschen (Standard)")>
    CanNotDelete
    <Description("Zeilen behalten, Fremdschlüssel wird auf Standardwert oder NULL gesetzt")>
    Keep
    <Description("Alles behalten, Zeilen und Fremdschlüsselwerte werden beibehalten")>
    KeepAll
    <Description("Zeilen löschen")>
    Delete
    <Description("Zeilem löschen mit Warnungen")>
    DeleteWithWarnings
    <Description("Nicht löschen, solange Zeilen den Eintrag verwenden; Fremdschlüssel sind zu leeren")>
    SetNull
    ' Names the callers use for the actions above.
    NoAction = CanNotDelete
    ''' <summary>
    ''' Each alias shares its target's value, so Cascade and Delete are both 3 and cannot be told
    ''' apart; listed through CboItems, aliases appear as extra entries labelled by field name.
    ''' </summary>
    Cascade = Delete
    Nocheck = KeepAll
    SetEmpty = SetNull
End Enum
