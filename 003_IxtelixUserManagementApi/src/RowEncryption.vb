' Two abstract row bases supply the table schema that their encryption-aware framework bases need:
' one is plain and one is tied to a manager type. Each reads the schema through SchemaMngr, using
' the data table name of the concrete row type. After the first read it keeps the schema in a
' per-instance field.
Imports System.ComponentModel
Imports Ixtelix.Data
Imports Ixtelix.Data.Encryption

''' <summary>
''' Base class for the Table based Row-Objects
''' </summary>
Public MustInherit Class RowEncryption
    Inherits DataRowObjectEncryption

    Private _tableSchema As DataTable

    Protected Sub New()
    End Sub

    Protected NotOverridable Overrides ReadOnly Property TableSchema As DataTable
        Get
            If Me._tableSchema Is Nothing Then
                ' Me.GetType is the runtime subclass, so each row class gets its own table's
                ' schema, not one shared by the base.
                Me._tableSchema = SchemaMngr.GetTableSchema(Me.GetType.GetDataTableName)
            End If
            Return Me._tableSchema
        End Get
    End Property

End Class

''' <summary>
''' Base class for the Table based Row-Objects
''' </summary>
''' <typeparam name="TManager">Type of DataSet Manager</typeparam>
Public MustInherit Class RowEncryption(Of TManager)
    Inherits DataRowObjectEncryption(Of TManager)

    Private _tableSchema As DataTable

    Protected Sub New()
    End Sub

    Protected NotOverridable Overrides ReadOnly Property TableSchema As DataTable
        Get
            If Me._tableSchema Is Nothing Then
                ' Same lazy per-instance load as the non-generic class above.
                Me._tableSchema = SchemaMngr.GetTableSchema(Me.GetType.GetDataTableName)
            End If
            Return Me._tableSchema
        End Get
    End Property

End Class
