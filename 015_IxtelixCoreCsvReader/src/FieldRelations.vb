Option Explicit On
Option Strict On

Imports System.Data

''' <summary>
''' Zuordnung CSV-Feldname -> Tabellen-Feldname aus der Relationstabelle der FieldRelationSettings.
''' </summary>
''' <remarks>Nur Zeilen mit einem Tabellen-Feldnamen gehören dazu, mit tableName nur die dieser Tabelle.</remarks>
Public Class FieldRelations
    Inherits Dictionary(Of String, String)

    Public Sub New(ByVal relationTable As DataTable)
        Me.New(relationTable, Nothing)
    End Sub

    Public Sub New(ByVal relationTable As DataTable, ByVal tableName As String)
        MyBase.New(StringComparer.OrdinalIgnoreCase)
        If relationTable Is Nothing Then Throw New ArgumentNullException("relationTable")
        For Each row As DataRow In relationTable.Rows
            If row.RowState = DataRowState.Deleted Then Continue For
            Dim tblFieldName As String = Convert.ToString(row("TblFieldName"))
            If String.IsNullOrEmpty(tblFieldName) Then Continue For
            If tableName IsNot Nothing AndAlso Not String.Equals(Convert.ToString(row("TableName")), tableName, StringComparison.OrdinalIgnoreCase) Then Continue For
            Me(Convert.ToString(row("CsvFieldName"))) = tblFieldName
        Next
    End Sub

End Class
