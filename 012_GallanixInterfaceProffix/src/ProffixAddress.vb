''' <summary>
''' An address as the PROFFIX REST server reads and writes it (ADR/Adresse).
''' </summary>
Public Class ProffixAddress
    Public Property AdressNr As Int32
    Public Property Name As String
    Public Property Strasse As String
    Public Property PLZ As String
    Public Property Ort As String
    Public Property Land As LandClass
End Class
