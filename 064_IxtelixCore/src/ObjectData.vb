''' <summary>
''' Klasse für generisches Speichern von Daten.
''' </summary>
''' <remarks>Basiert auf einer Dictionary(Of String, Object)-Collection.</remarks>
Public Class ObjectData
    Inherits Dictionary(Of String, Object)
    Implements ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Keys and value references are copied; objects referenced by the values are shared between
    ''' original and clone.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim objRet As New ObjectData
        For Each kvp As KeyValuePair(Of String, Object) In Me
            objRet.Add(kvp.Key, kvp.Value)
        Next
        Return objRet
    End Function
End Class
