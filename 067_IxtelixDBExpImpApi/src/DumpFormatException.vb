''' <summary>
''' Records where a line is malformed: line number, current table and line type. These values are
''' also built into the message text.
''' </summary>
Class DumpFormatException
    Inherits InvalidOperationException

    Private _LineNumber As Integer
    Private _TableName As String
    Private _LineType As Char

    ''' <summary>
    ''' The message is built by the shared CreateMessage before the base constructor runs, because
    ''' instance fields cannot be used there yet.
    ''' </summary>
    Public Sub New(message As String)
        Me.New(message, 0, Nothing, Nothing)
    End Sub

    Public Sub New(message As String, lineNumber As Integer, tableName As String, lineType As Char)
        MyBase.New(CreateMessage(message, lineNumber, tableName, lineType))

        _LineNumber = lineNumber
        _TableName = tableName
        _LineType = lineType
    End Sub

    Public Sub New(message As String, lineNumber As Integer, tableName As String, lineType As Char, innerException As Exception)
        MyBase.New(CreateMessage(message, lineNumber, tableName, lineType), innerException)

        _LineNumber = lineNumber
        _TableName = tableName
        _LineType = lineType
    End Sub

    Public ReadOnly Property LineNumber As Integer
        Get
            Return _LineNumber
        End Get
    End Property

    Public ReadOnly Property TableName As String
        Get
            Return _TableName
        End Get
    End Property

    Public ReadOnly Property LineType As Char
        Get
            Return _LineType
        End Get
    End Property

    Private Shared Function CreateMessage(message As String, lineNumber As Integer, tableName As String, lineType As Char) As String

        ' A blank table name is shown as the no-table text. A Nothing line type (Chr(0)), which
        ' the parser passes when the type is missing, is shown as "<unbekannt>".
        Dim tableNameInfo As String = If(String.IsNullOrWhiteSpace(tableName), GlobalStrings.DumpFormatNoTable, tableName)
        Dim lineTypeInfo As String = If(lineType = Nothing, "<unbekannt>", lineType.ToString())

        Return String.Format(GlobalStrings.DumpFormatExceptionDetails, message, lineNumber, tableNameInfo, lineTypeInfo)
    End Function

End Class
