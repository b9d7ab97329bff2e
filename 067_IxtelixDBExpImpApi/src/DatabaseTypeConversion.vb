Option Explicit On
Option Strict On

Imports Ixtelix.Data.Info

Friend NotInheritable Class DatabaseTypeConversion
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Uses the DatabaseInfo mapping first; only a None result falls through to the local name
    ''' table, which ignores length and dbAppType.
    ''' </summary>
    Friend Shared Function GetDataTypeToId(dataType As String,
                                           length As Integer,
                                           dbAppType As DBAppType) As AtDataType
        Dim atDataType As AtDataType = DatabaseInfo.GetDataTypeId(dataType,
                                                                  length,
                                                                  dbAppType)
        If atDataType <> AtDataType.None Then
            Return atDataType
        End If

        Return GetFallbackDataTypeToId(dataType)
    End Function

    ''' <summary>
    ''' Blank names and names not listed below both give None, so callers see no difference between
    ''' them.
    ''' </summary>
    Private Shared Function GetFallbackDataTypeToId(dataType As String) As AtDataType
        If String.IsNullOrWhiteSpace(dataType) Then
            Return AtDataType.None
        End If

        ' Trimming and lower-casing make " NVARCHAR " match "nvarchar" and map to VarChar.
        Dim key As String = dataType.Trim().ToLowerInvariant()
        Select Case key
            Case "bit"
                Return AtDataType.Boolean
            Case "tinyint", "smallint", "int"
                Return AtDataType.Int
            Case "decimal", "numeric", "money", "smallmoney"
                Return AtDataType.Decimal
            ' "float" maps to Double while "real" maps to Float, so the type names and enum names
            ' do not line up one to one.
            Case "float"
                Return AtDataType.Double
            Case "real"
                Return AtDataType.Float
            ' Date-only, time-only and offset types all share DateTime; only smalldatetime keeps
            ' its own member.
            Case "date", "datetime", "datetime2", "datetimeoffset", "time"
                Return AtDataType.DateTime
            Case "smalldatetime"
                Return AtDataType.SmallDateTime
            Case "uniqueidentifier"
                Return AtDataType.Guid
            ' Every binary type maps to Image, and every character or xml type below maps to
            ' VarChar, whatever its length.
            Case "binary", "varbinary", "image"
                Return AtDataType.Image
            Case "char", "varchar", "text", "nchar", "nvarchar", "ntext", "xml"
                Return AtDataType.VarChar
            Case Else
                Return AtDataType.None
        End Select
    End Function

End Class
