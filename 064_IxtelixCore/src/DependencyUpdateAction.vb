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
End Enum
