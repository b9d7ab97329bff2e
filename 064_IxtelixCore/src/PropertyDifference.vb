''' <summary>
''' Stellt einen Unterschied zwischen zwei Objekten dar.
''' </summary>
Public Class PropertyDifference
    ''' <summary>
    ''' Holds "&lt;Object&gt;" when one of the compared objects was itself Nothing.
    ''' </summary>
    Public Property PropertyName As String
    Private _Value1 As Object
    Public Property Value1 As Object
        Get
            Return _Value1
        End Get
        Set(value As Object)
            _Value1 = value
        End Set
    End Property

    Private _Value2 As Object
    Public Property Value2 As Object
        Get
            Return _Value2
        End Get
        Set(value As Object)
            _Value2 = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' For example, PropertyName "Age" with values 3 and 5 gives "Age: 3 <> 5", and a Nothing
        ' value prints as empty text.
        Return $"{Me.PropertyName}: {Me.Value1} <> {Me.Value2}"
    End Function
End Class
