' Holds one row of primary key or unique key metadata: constraint name, table and column, with
' primary keys also carrying an integer CompositeKey value.
Option Strict On
Option Explicit On

Public Class PrimaryKey
    Inherits BaseDBObject

    Sub New(dbAppType As DBAppType)
        MyBase.New(dbAppType)
    End Sub

    Public Property Name() As String
    Public Property TableName() As String
    Public Property ColumnName() As String
    Public Property CompositeKey() As Integer
End Class

Public Class UniqueKey
    Inherits BaseDBObject

    Sub New(dbAppType As DBAppType)
        MyBase.New(dbAppType)
    End Sub

    Public Property Name() As String
    Public Property TableName() As String
    Public Property ColumnName() As String
End Class
