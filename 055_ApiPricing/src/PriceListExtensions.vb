Imports System.Runtime.CompilerServices

Public Enum PLType
    ''' <summary>
    ''' None is the value when no configured code matches or PLTypeCode is blank.
    ''' </summary>
    None = 0
    WasteType = 1
    ObjectItem = 2
    ObjectType = 3
    Article = 4
    ''' <summary>
    ''' Named by the price list line editor (060), which leaves its fields as they are for it; no
    ''' price code gives it.
    ''' </summary>
    COMPLETE = 5
    ''' <summary>
    ''' The line editor's (060) names of the lists keyed by container and by waste type.
    ''' </summary>
    WithTour = ObjectItem
    WithoutTour = WasteType
    ''' <summary>
    ''' The line grid's (060) names of the four kinds, one per key column it brings to the front.
    ''' </summary>
    Containers = ObjectItem
    Oil = WasteType
    Scraps = Article
    Textile = ObjectType
    ''' <summary>
    ''' The recycling run's container lists (048), which 079 and InvoiceManager.RecyclePriceLists
    ''' also take as ObjectItem lists.
    ''' </summary>
    Recycling = ObjectItem
    ''' <summary>
    ''' Docking fee lists: those of the fixed price list type code D (Andockgebühren, see
    ''' PriceListTypes), whose lines are keyed by container. GetPLType never gives it; IsOfPLType
    ''' selects its lists.
    ''' </summary>
    Docking = 6
End Enum

Module PriceListExtensions

    <Extension>
    Friend Function GetPLType(priceList As PriceList) As PLType
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")
        Dim result As PLType = PLType.None

        ' Each check overwrites the previous result. A code listed in several settings therefore
        ' resolves with priority WasteType, then ObjectType, then ObjectItem, then Article.
        ' Manager must be set whenever PLTypeCode is not blank, because every check reads its
        ' setting through it.
        If IsArticleType(priceList) Then
            result = PLType.Article
        End If
        If IsObjectItemType(priceList) Then
            result = PLType.ObjectItem
        End If
        If IsObjectTypeType(priceList) Then
            result = PLType.ObjectType
        End If
        If IsWasteTypeType(priceList) Then
            result = PLType.WasteType
        End If
        Return result
    End Function

    <Extension>
    Friend Function GetPLTypeName(ByVal plType As PLType) As String
        Select Case plType
            Case PLType.Article
                Return PricingStrings.PLTypeNameArticle
            Case PLType.ObjectItem
                Return PricingStrings.PLTypeNameObjectItem
            Case PLType.ObjectType
                Return PricingStrings.PLTypeNameObjectType
            Case PLType.WasteType
                Return PricingStrings.PLTypeNameWasteType
            Case PLType.Docking
                Return PricingStrings.PLTypeNameDocking
            ' None and any value outside the five named members both return the None name.
            Case Else
                Return PricingStrings.PLTypeNameNone
        End Select
    End Function

    ''' <summary>
    ''' Docking asks for the fixed type code D, every other type for GetPLType.
    ''' </summary>
    <Extension>
    Friend Function IsOfPLType(priceList As PriceList, plType As PLType) As Boolean
        If plType = PLType.Docking Then Return IsValidCode("D", priceList.PLTypeCode)
        Return priceList.GetPLType() = plType
    End Function

    'Read AppSetting and check if priceList is of type Article
    Private Function IsArticleType(priceList As PriceList) As Boolean
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")
        ' A blank code returns False without reading the setting.
        If String.IsNullOrWhiteSpace(priceList.PLTypeCode) Then
            Return False
        Else
            Return IsValidCode(Api.AppSettings.AppSettingsHelper.GetPriceCodeArticle(priceList.Manager.AppSettingsMngr), priceList.PLTypeCode)
        End If
    End Function

    'Read AppSetting and check if priceList is of type ObjectItem
    Private Function IsObjectItemType(priceList As PriceList) As Boolean
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")
        If String.IsNullOrWhiteSpace(priceList.PLTypeCode) Then
            Return False
        Else
            Return IsValidCode(Api.AppSettings.AppSettingsHelper.GetPriceCodeObjectItem(priceList.Manager.AppSettingsMngr), priceList.PLTypeCode)
        End If
    End Function

    'Read AppSetting and check if priceList is of type ObjectType
    Private Function IsObjectTypeType(priceList As PriceList) As Boolean
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")
        If String.IsNullOrWhiteSpace(priceList.PLTypeCode) Then
            Return False
        Else
            Return IsValidCode(Api.AppSettings.AppSettingsHelper.GetPriceCodeObjectType(priceList.Manager.AppSettingsMngr), priceList.PLTypeCode)
        End If
    End Function

    'Read AppSetting and check if priceList is of type WasteType
    Private Function IsWasteTypeType(priceList As PriceList) As Boolean
        If priceList Is Nothing Then Throw New ArgumentNullException("priceList")
        If String.IsNullOrWhiteSpace(priceList.PLTypeCode) Then
            Return False
        Else
            Return IsValidCode(Api.AppSettings.AppSettingsHelper.GetPriceCodeWasteType(priceList.Manager.AppSettingsMngr), priceList.PLTypeCode)
        End If
    End Function

    'Check if code is one of the semicolon separated sysCodes
    Private Function IsValidCode(sysCodes As String, code As String) As Boolean
        ' A blank setting or a blank code never matches.
        If String.IsNullOrWhiteSpace(sysCodes) Then
            Return False
        ElseIf String.IsNullOrWhiteSpace(code) Then
            Return False
        Else
            ' Entries are not trimmed, so with the setting "A; B" the code "B" does not match "
            ' B". Empty entries from ";;" are dropped.
            For Each codeString As String In sysCodes.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                ' Case is ignored using the current culture, so the result can depend on the
                ' thread's culture.
                If String.Equals(codeString, code, StringComparison.CurrentCultureIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function

End Module
