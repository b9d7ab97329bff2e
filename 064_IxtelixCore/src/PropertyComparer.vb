Imports System.ComponentModel

''' <summary>
''' Vergleicht zwei Objekte über den Wert einer Eigenschaft, auf- oder absteigend.
''' </summary>
''' <remarks>Nothing steht aufsteigend vor jedem Wert. Werte, die IComparable nicht kennen, werden
''' über ihren Text verglichen.</remarks>
Public Class PropertyComparer(Of T)
    Implements IComparer(Of T)

    Private ReadOnly _property As PropertyDescriptor
    Private ReadOnly _direction As ListSortDirection

    Public Sub New(prop As PropertyDescriptor, direction As ListSortDirection)
        If prop Is Nothing Then Throw New ArgumentNullException("prop")
        _property = prop
        _direction = direction
    End Sub

    Public Function Compare(x As T, y As T) As Integer Implements IComparer(Of T).Compare
        Dim xValue As Object = If(x Is Nothing, Nothing, _property.GetValue(x))
        Dim yValue As Object = If(y Is Nothing, Nothing, _property.GetValue(y))
        Dim result As Integer

        If xValue Is Nothing AndAlso yValue Is Nothing Then
            result = 0
        ElseIf xValue Is Nothing Then
            result = -1
        ElseIf yValue Is Nothing Then
            result = 1
        ElseIf TypeOf xValue Is IComparable AndAlso xValue.GetType() Is yValue.GetType() Then
            result = DirectCast(xValue, IComparable).CompareTo(yValue)
        Else
            result = String.Compare(xValue.ToString(), yValue.ToString(), StringComparison.CurrentCulture)
        End If

        Return If(_direction = ListSortDirection.Descending, -result, result)
    End Function

End Class
