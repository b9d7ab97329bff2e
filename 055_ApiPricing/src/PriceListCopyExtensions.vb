Imports System.Reflection
Imports System.Runtime.CompilerServices

Public Module PriceListCopyExtensions

    Private ReadOnly bindingFlagForCopy As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    ''' <summary>
    '''     Copies PriceList header at new PriceList entity.
    ''' </summary>
    ''' <param name="priceList">PriceList. Must not be null.</param>
    ''' <returns>Copy of PriceList including PriceListDets.</returns>
    <Extension>
    Public Function CopyPriceList(priceList As PriceList) As PriceList
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")

        ' Names longer than 43 characters are cut to 43, so with the seven-character "(Kopie)"
        ' prefix the copied name is at most 50 characters.
        Dim newPriceList = priceList.ShallowCopy
        If (newPriceList.PListName.Length > 43) Then
            ' Remove keeps the first 42 characters plus the last one. A 50-character name loses
            ' indices 42 to 48, leaving 43.
            newPriceList.PListName = newPriceList.PListName.Remove(42, (newPriceList.PListName.Length - 43))
        End If
        newPriceList.PListName = "(Kopie)" & newPriceList.PListName

        ' The copy is registered with the source's manager before any detail rows are added to it.
        priceList.Manager.PriceLists.Add(newPriceList)
        For Each pld As PriceListDet In priceList.PriceListDets
            ' Each detail row is added as its ShallowCopy, not as the source row itself.
            newPriceList.PriceListDets.Add(pld.ShallowCopy)
        Next

        Return newPriceList
    End Function

    ''' <summary>
    '''     Copy PricelistDet at new PriceListDet entity with changed ValidFrom DateTime.
    ''' </summary>
    ''' <param name="priceListDet">Price list detail must be not null. </param>
    ''' <param name="validFrom"> Valid from date time. </param>
    ''' <returns>New PriceListDet with changed validFrom date.</returns>
    <Extension>
    Public Function СopyPriceListDet(priceListDet As PriceListDet, validFrom As DateTime) As PriceListDet
        If priceListDet Is Nothing Then Throw New ArgumentNullException("priceListDet")
        Dim newPriceListDet As PriceListDet = priceListDet.ShallowCopy
        ' Only ValidFrom is set after ShallowCopy. The source row is not changed here.
        newPriceListDet.ValidFrom = validFrom
        Return newPriceListDet

    End Function

End Module
