''' <summary>
''' Defines a referential cleanup rule used when importing dependent table data.
''' </summary>
Public NotInheritable Class ReferentialCleanupRule
    ''' <summary>
    ''' Gets or sets the child table that contains the foreign key column.
    ''' </summary>
    Public Property ChildTableName As String

    ''' <summary>
    ''' Gets or sets the child column that references the parent table.
    ''' </summary>
    Public Property ChildColumnName As String

    ''' <summary>
    ''' Gets or sets the parent table that owns the referenced key.
    ''' </summary>
    Public Property ParentTableName As String

    ''' <summary>
    ''' Gets or sets the referenced key column in the parent table.
    ''' </summary>
    Public Property ParentColumnName As String

    ''' <summary>
    ''' Gets or sets the handling policy for child rows without a matching parent row.
    ''' </summary>
    Public Property CleanupMode As ReferentialCleanupMode
End Class
