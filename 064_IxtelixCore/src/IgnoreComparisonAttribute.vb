''' <summary>
''' Markiert Eigenschaften, die bei der Prüfung auf Objekt-Deckungsgleichheit ignoriert werden sollen.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class IgnoreComparisonAttribute
    Inherits Attribute

End Class
