''' <summary>
''' Holds one column name paired with a replacement value. The name is fixed at construction and
''' must contain non-whitespace text, otherwise ArgumentNullException is raised. The replacement
''' value may be any object, including Nothing, and can be changed later through the property.
''' </summary>
Friend Class ColumnValueOverride
    Private _ColumnName As String
    Private _ReplaceValueWith As Object
    Public Sub New(ByVal columnName As String, ByVal replaceValueWith As Object)
        If (String.IsNullOrWhiteSpace(columnName)) Then
            Throw New ArgumentNullException("columnName")
        End If
        Me._ColumnName = columnName
        Me.ReplaceValueWith = replaceValueWith
    End Sub
    Friend ReadOnly Property ColumnName() As String
        Get
            Return Me._ColumnName
        End Get
    End Property
    Friend Property ReplaceValueWith() As Object
        Get
            Return Me._ReplaceValueWith
        End Get
        Set(value As Object)
            Me._ReplaceValueWith = value
        End Set
    End Property

End Class
