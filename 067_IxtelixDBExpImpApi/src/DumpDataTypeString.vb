' Parses and formats a data-type descriptor of the form "type id,character max", so "3,50" yields
' type 3 with a maximum of 50, and ToString writes the same text back. Both constructors store -1
' as the maximum when no length is given, and always for DoubleText.
Imports Ixtelix.Data.Info

Class DumpDataTypeString

    Private _IdDataType As AtDataType
    Private _CharacterMax As Integer

    Public Sub New(strValue As String)

        ' Null or whitespace input skips parsing, leaving the type at its zero value and the
        ' maximum at 0, so ToString then gives "0,0".
        If Not String.IsNullOrWhiteSpace(strValue) Then
            If strValue.Contains(",") Then
                Dim ary As String() = strValue.Split(","c)
                ' Only the first two parts are read, so "3,50,7" still yields type 3 and maximum
                ' 50.
                If ary.Length > 1 Then
                    _IdDataType = CType(CInt(ary(0)), AtDataType)
                    _CharacterMax = CInt(ary(1))
                Else
                    _IdDataType = CType(CInt(ary(0)), AtDataType)
                    _CharacterMax = -1
                End If
            Else
                _IdDataType = CType(CInt(strValue), AtDataType)
                _CharacterMax = -1
            End If

            If IdDataType = AtDataType.DoubleText Then
                _CharacterMax = -1
            End If

        End If

    End Sub

    Public Sub New(atDataType As AtDataType, length As Integer)
        _IdDataType = atDataType
        _CharacterMax = length

        If IdDataType = AtDataType.DoubleText Then
            _CharacterMax = -1
        End If

    End Sub

    Public ReadOnly Property IdDataType As AtDataType
        Get
            Return _IdDataType
        End Get
    End Property

    Public ReadOnly Property CharacterMax As Integer
        Get
            Return _CharacterMax
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return String.Format("{0},{1}", CInt(IdDataType), CharacterMax)
    End Function
End Class
