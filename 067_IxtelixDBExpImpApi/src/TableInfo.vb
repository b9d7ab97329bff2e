''' <summary>
''' Describes one table entry of a request: its name, an optional filter condition given without the
''' WHERE keyword, an optional load type and per-column import values. The ImportValues list is
''' created with each instance and can be filled but not replaced.
''' </summary>
Public NotInheritable Class TableInfo
    Public Property TableName As String
    Public Property WhereCondition As String
    Public Property LoadType As LoadType?
    Public ReadOnly Property ImportValues As New List(Of ImportValue)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A blank or whitespace name throws ArgumentNullException here, while the parameterless
    ''' constructor leaves TableName Nothing.
    ''' </summary>
    Public Sub New(ByVal tableName As String, Optional ByVal whereCondition As String = Nothing)
        If String.IsNullOrWhiteSpace(tableName) Then
            Throw New ArgumentNullException(NameOf(tableName))
        End If

        Me.TableName = tableName
        Me.WhereCondition = whereCondition
    End Sub

    Public Overrides Function ToString() As String
        If String.IsNullOrWhiteSpace(Me.WhereCondition) Then
            Return Me.TableName
        End If

        ' Example: "Orders" with condition "Id > 5" shows as "Orders (WHERE Id > 5)".
        Return $"{Me.TableName} (WHERE {Me.WhereCondition})"
    End Function
End Class

Public NotInheritable Class ImportValue
    Public Property ColumnName As String
    Public Property Value As Object
End Class
