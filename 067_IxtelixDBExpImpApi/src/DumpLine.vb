''' <summary>
''' Keeps one parsed dump line: its number, the text as read before any decryption, its type
''' character, and its unescaped values after the type. A null value list is stored as an empty
''' list.
''' </summary>
Friend NotInheritable Class DumpLine

    Private _LineNumber As Integer
    Private _RawText As String
    Private _LineType As Char
    Private _Values As List(Of String)

    Public Sub New(lineNumber As Integer, rawText As String, lineType As Char, values As List(Of String))
        _LineNumber = lineNumber
        _RawText = rawText
        _LineType = lineType
        _Values = If(values, New List(Of String)())
    End Sub

    Public ReadOnly Property LineNumber As Integer
        Get
            Return _LineNumber
        End Get
    End Property

    Public ReadOnly Property RawText As String
        Get
            Return _RawText
        End Get
    End Property

    Public ReadOnly Property LineType As Char
        Get
            Return _LineType
        End Get
    End Property

    Public ReadOnly Property Values As List(Of String)
        Get
            Return _Values
        End Get
    End Property

End Class
