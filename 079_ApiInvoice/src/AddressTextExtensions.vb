Imports Ixtelix.Windows.Tools

''' <summary>
''' Header and footer texts of an invoice address, built as DocParamExtensions builds them from
''' a parameter set: lines 1 and 2 give text 1, lines 3 and 4 give text 2, as RTF.
''' </summary>
Module AddressTextExtensions

    <Runtime.CompilerServices.Extension>
    Friend Function GetHeaderText1(address As Api.Address.Address) As String
        ' A missing address throws instead of yielding empty text, and the other three functions
        ' do the same.
        If address Is Nothing Then Throw New ArgumentNullException(NameOf(address))
        ' Header text 1 joins address lines T1 and T2, and GetHeaderText2 joins T3 and T4.
        Return JoinRtfLines(address.IndInvoiceTxtxT1, address.IndInvoiceTxtxT2)
    End Function

    <Runtime.CompilerServices.Extension>
    Friend Function GetHeaderText2(address As Api.Address.Address) As String
        If address Is Nothing Then Throw New ArgumentNullException(NameOf(address))
        Return JoinRtfLines(address.IndInvoiceTxtxT3, address.IndInvoiceTxtxT4)
    End Function

    <Runtime.CompilerServices.Extension>
    Friend Function GetFooterText1(address As Api.Address.Address) As String
        If address Is Nothing Then Throw New ArgumentNullException(NameOf(address))
        ' Footer text 1 joins address lines B1 and B2, and GetFooterText2 joins B3 and B4.
        Return JoinRtfLines(address.IndInvoiceTxtxB1, address.IndInvoiceTxtxB2)
    End Function

    <Runtime.CompilerServices.Extension>
    Friend Function GetFooterText2(address As Api.Address.Address) As String
        If address Is Nothing Then Throw New ArgumentNullException(NameOf(address))
        Return JoinRtfLines(address.IndInvoiceTxtxB3, address.IndInvoiceTxtxB4)
    End Function

    ''' <summary>
    ''' Lines that are Nothing, empty or whitespace only count as absent. With both absent, the
    ''' result is the empty string. A present first line is converted to RTF with ToRtfText, and a
    ''' present second line is added with AppendRtfText.
    ''' </summary>
    Private Function JoinRtfLines(firstLine As String, secondLine As String) As String
        Dim result As String = ""
        If Not String.IsNullOrWhiteSpace(firstLine) Then result = firstLine.ToRtfText
        If Not String.IsNullOrWhiteSpace(secondLine) Then result.AppendRtfText(secondLine)
        Return result
    End Function

End Module
