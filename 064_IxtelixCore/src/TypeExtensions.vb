Imports System.Runtime.CompilerServices

Public Module TypeExtensions

    ''' <summary>
    ''' Setzt den Text zwischen openChar und closeChar; ChrW(0) als closeChar setzt openChar auf beide Seiten.
    ''' </summary>
    <Extension()>
    Public Function AddBrackets(value As String, openChar As Char, closeChar As Char) As String
        If closeChar = ChrW(0) Then closeChar = openChar
        Return openChar & value & closeChar
    End Function

    ''' <summary>
    ''' True für die ganzzahligen und die Gleitkomma-/Dezimaltypen (auch als Nullable).
    ''' </summary>
    <Extension()>
    Public Function IsNumericType(t As Type) As Boolean
        Select Case Type.GetTypeCode(If(Nullable.GetUnderlyingType(t), t))
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' True für Date (auch als Nullable).
    ''' </summary>
    <Extension()>
    Public Function IsDateType(t As Type) As Boolean
        Return If(Nullable.GetUnderlyingType(t), t) Is GetType(Date)
    End Function

    ''' <summary>
    ''' Entfernt openChar am Anfang und closeChar am Ende, wenn der Text von beiden eingefasst ist.
    ''' </summary>
    <Extension()>
    Public Function RemoveBrackets(value As String, openChar As Char, closeChar As Char) As String
        If value Is Nothing OrElse value.Length < 2 OrElse value(0) <> openChar OrElse value(value.Length - 1) <> closeChar Then Return value
        Return value.Substring(1, value.Length - 2)
    End Function

End Module
