Imports System.Runtime.CompilerServices

Public Module NumericExtensions

    ''' <summary>
    ''' Kaufmännische Rundung auf 5 Rappen (0.05), die Hälfte vom Nullpunkt weg.
    ''' </summary>
    <Extension()>
    Public Function SwissCommercialRound(value As Decimal) As Decimal
        Return Math.Round(value * 20D, MidpointRounding.AwayFromZero) / 20D
    End Function

    <Extension()>
    Public Function SwissCommercialRound(value As Single) As Single
        Return CSng(SwissCommercialRound(CDec(value)))
    End Function

End Module
