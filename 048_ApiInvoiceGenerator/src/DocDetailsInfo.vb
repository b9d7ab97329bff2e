Imports Api.Base
Imports Api.Financial

''' <summary>
''' Text, unit, VAT and price found for one generated invoice line (object price, docking fee,
''' install fee or a price list line), and how many units it counts.
''' Two infos are equal when text, unit, VAT, price and WeightOne agree: equal docking fees are
''' then written as one line whose Amount counts them.
''' </summary>
Friend Class DocDetailsInfo

    Public Property Text As String
    Public Property Unit As Unit
    Public Property Tax As Tax
    Public Property Price As Decimal
    Public Property WeightOne As Boolean
    ''' <summary>Number of units of the line; a new info counts one.</summary>
    Public Property Amount As Decimal = 1D
    ''' <summary>The object item the info was found for, as text for the protocol.</summary>
    Public Property ObjItmStr As String

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, DocDetailsInfo)
        If other Is Nothing Then Return False
        Return String.Equals(Text, other.Text) AndAlso Unit Is other.Unit AndAlso Tax Is other.Tax AndAlso
               Price = other.Price AndAlso WeightOne = other.WeightOne
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return If(Text, "").GetHashCode() Xor Price.GetHashCode()
    End Function

End Class
