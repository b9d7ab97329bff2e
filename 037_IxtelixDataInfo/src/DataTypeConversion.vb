''' <summary>
''' Datentyp einer Datenbankspalte mit Grösse und Nachkommastellen.
''' </summary>
Public Class AtDataTypeInfo

    ''' <summary>
    ''' The three values are stored unchanged and cannot change afterwards, because each property is
    ''' ReadOnly.
    ''' </summary>
    Public Sub New(dataType As AtDataType, size As Integer, scale As Integer)
        Me.DataType = dataType
        Me.Size = size
        Me.Scale = scale
    End Sub

    Public ReadOnly Property DataType As AtDataType
    Public ReadOnly Property Size As Integer
    Public ReadOnly Property Scale As Integer

End Class

''' <summary>
''' Übersetzt die SQL-Datentypen der Datenbank in AtDataType und zurück.
''' </summary>
Public Module DataTypeConversion

    Public Function ConvertSqlDataTypeToDataType(sqlDataType As String, maxLength As Integer, dbAppType As DBAppType) As AtDataType
        ' The name is trimmed and lowercased first, so " NVARCHAR " matches "nvarchar". A name
        ' that is Nothing becomes an empty string and falls through to None.
        Select Case If(sqlDataType, "").Trim().ToLowerInvariant()
            ' Every text type, xml included, becomes VarChar, and the length is not kept.
            ' "uniqueidentifierstr" lands here, while "uniqueidentifier" maps to Guid.
            Case "nvarchar", "varchar", "nchar", "char", "ntext", "text", "long varchar", "long nvarchar", "xml", "sysname", "uniqueidentifierstr"
                Return AtDataType.VarChar
            ' Integers of every width share Int, so GetSqlDataType turns any of them back into
            ' "int".
            Case "int", "integer", "smallint", "tinyint", "bigint", "unsigned int", "unsigned bigint"
                Return AtDataType.Int
            Case "real" : Return AtDataType.Single
            Case "float", "double" : Return AtDataType.Double
            Case "decimal", "numeric", "money", "smallmoney" : Return AtDataType.Decimal
            ' All five date and time names share DateTime. On the way back GetSqlDataType gives
            ' "datetime", or "timestamp" on Anywhere.
            Case "datetime", "datetime2", "date", "time", "datetimeoffset" : Return AtDataType.DateTime
            Case "smalldatetime" : Return AtDataType.SmallDateTime
            ' SQL Anywhere's timestamp is a date and time; SQL Server's is a row version.
            Case "timestamp" : Return If(dbAppType = DBAppType.Anywhere, AtDataType.DateTime, AtDataType.Image)
            ' Binary names become Image. On any type other than Anywhere, "timestamp" also ends up
            ' here through the case above.
            Case "image", "varbinary", "binary", "long binary", "rowversion", "tinyblob", "blob", "mediumblob", "longblob" : Return AtDataType.Image
            Case "uniqueidentifier" : Return AtDataType.Guid
            Case "bit" : Return AtDataType.Boolean
            ' An unknown name gives None. For None, GetSqlDataType and GetDotNetType return
            ' Nothing, and GetDbType returns String.
            Case Else : Return AtDataType.None
        End Select
    End Function

    ''' <summary>
    ''' This is the reverse of ConvertSqlDataTypeToDataType. For example, DateTime on Anywhere gives
    ''' "timestamp", which maps back to DateTime only when the type is Anywhere again.
    ''' </summary>
    Public Function GetSqlDataType(id As AtDataType, dbAppType As DBAppType) As String
        Dim anywhere As Boolean = (dbAppType = DBAppType.Anywhere)
        Select Case id
            ' Only "nvarchar" is returned, with no length, while Image on SQL Server carries
            ' "(max)".
            Case AtDataType.VarChar : Return "nvarchar"
            ' AutoNumber shares "int" with Int, so converting back from SQL never yields
            ' AutoNumber.
            Case AtDataType.Int, AtDataType.AutoNumber : Return "int"
            Case AtDataType.Single : Return "real"
            Case AtDataType.Double : Return "float"
            Case AtDataType.Decimal : Return "decimal"
            Case AtDataType.DateTime : Return If(anywhere, "timestamp", "datetime")
            Case AtDataType.SmallDateTime : Return "smalldatetime"
            Case AtDataType.Image : Return If(anywhere, "long binary", "varbinary(max)")
            Case AtDataType.Guid : Return "uniqueidentifier"
            Case AtDataType.Boolean : Return "bit"
            Case Else : Return Nothing
        End Select
    End Function

    Public Function GetDbType(id As AtDataType) As System.Data.DbType
        Select Case id
            Case AtDataType.VarChar : Return System.Data.DbType.String
            Case AtDataType.Int, AtDataType.AutoNumber : Return System.Data.DbType.Int32
            Case AtDataType.Single : Return System.Data.DbType.Single
            Case AtDataType.Double : Return System.Data.DbType.Double
            Case AtDataType.Decimal : Return System.Data.DbType.Decimal
            ' Both date kinds give DbType.DateTime, so SmallDateTime is not told apart at the
            ' parameter level.
            Case AtDataType.DateTime, AtDataType.SmallDateTime : Return System.Data.DbType.DateTime
            Case AtDataType.Image : Return System.Data.DbType.Binary
            Case AtDataType.Guid : Return System.Data.DbType.Guid
            Case AtDataType.Boolean : Return System.Data.DbType.Boolean
            ' None and any unlisted value fall back to String rather than failing.
            Case Else : Return System.Data.DbType.String
        End Select
    End Function
    ''' <summary>
    ''' Image gives a byte array. For None the result is Nothing, so callers must check it before
    ''' using the type.
    ''' </summary>
    Public Function GetDotNetType(id As AtDataType) As Type
        Select Case id
            Case AtDataType.VarChar : Return GetType(String)
            Case AtDataType.Int, AtDataType.AutoNumber : Return GetType(Integer)
            Case AtDataType.Single : Return GetType(Single)
            Case AtDataType.Double : Return GetType(Double)
            Case AtDataType.Decimal : Return GetType(Decimal)
            Case AtDataType.DateTime, AtDataType.SmallDateTime : Return GetType(Date)
            Case AtDataType.Image : Return GetType(Byte())
            Case AtDataType.Guid : Return GetType(Guid)
            Case AtDataType.Boolean : Return GetType(Boolean)
            Case Else : Return Nothing
        End Select
    End Function
End Module
