''' <summary>
''' Fester Filter eines BrowserControls: nur Einträge, deren Eigenschaft PropertyName den Wert Value
''' hat.
''' </summary>
Public Class FilterProperty

    Public Property PropertyName As String
    Public Property Value As Object

    Public Function IsMatch(item As Object) As Boolean
        If String.IsNullOrEmpty(PropertyName) Then Return True
        Dim prop = item.GetType().GetProperty(PropertyName)
        Return prop IsNot Nothing AndAlso Object.Equals(prop.GetValue(item), Value)
    End Function

End Class
