''' <summary>
''' Pairs a LandNr code with its Bezeichnung text as plain data.
''' </summary>
Public Class LandClass
    Public Property LandNr As String
    Public Property Bezeichnung As String
End Class
