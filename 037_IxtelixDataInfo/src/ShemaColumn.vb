' Describes one table column as read from schema metadata and maps its SQL type to an
' AtDataTypeInfo. Equality depends on location alone, so two columns are equal when their catalog,
' schema, table and column names match.
Option Strict On
Option Explicit On


Imports Ixtelix.Core.Utils

Public Class ShemaColumn
    Inherits BaseDBObject

    Sub New(dbAppType As DBAppType)
        MyBase.New(dbAppType)
    End Sub

Public Property Catalog() As String
Public Property Schema() As String
Public Property TableName() As String
Public Property ColumnName() As String

    Public Property ColumnPos() As Integer
    Public Property ColumnDefault() As String

    Public Property IsNullable() As Boolean

    Public Property DataType() As String
    Public Property MaxLength() As Integer
    Public Property Scale() As Integer

    Public Property IsIdentity() As Boolean
    Public Property Exists() As Boolean
    '-----------------------------------------------------------------------
    Public Function GetAtDataTypeInfo() As AtDataTypeInfo
        ' The SQL type name, MaxLength and the database type together select the converted type.
        ' MaxLength and Scale are also passed through unchanged.
        Return New AtDataTypeInfo(DataTypeConversion.ConvertSqlDataTypeToDataType(Me.DataType(), Me.MaxLength(), Me.DBAppType()), Me.MaxLength, Me.Scale)
    End Function
    '-----------------------------------------------------------------------
    Public Overrides Function ToString() As String
        Return Me.ColumnName()
    End Function

''' <summary>
''' Requires the exact same runtime type. Names are compared ignoring case under the current
''' culture; position, data type, nullability and the other properties are not compared.
''' </summary>
Public Overrides Function Equals(obj As Object) As Boolean
' If parameter cannot be cast to ShemaColumn return false.
If (obj Is Nothing OrElse Not [GetType]().Equals(obj.[GetType]())) Then
Return False
End If

' Return true if the fields match:
Dim c As ShemaColumn = DirectCast(obj, ShemaColumn)
If Not String.Equals(Me.Catalog(), c.Catalog(), StringComparison.CurrentCultureIgnoreCase) Then
Return False
End If
If Not String.Equals(Me.Schema(), c.Schema(), StringComparison.CurrentCultureIgnoreCase) Then
Return False
End If
If Not String.Equals(Me.TableName(), c.TableName(), StringComparison.CurrentCultureIgnoreCase) Then
Return False
End If
If Not String.Equals(Me.ColumnName(), c.ColumnName(), StringComparison.CurrentCultureIgnoreCase) Then
Return False
End If

Return True
End Function
End Class
