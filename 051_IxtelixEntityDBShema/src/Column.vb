Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Imports Ixtelix.Core

''' <summary>
''' Datentyp einer Spalte (SQL-Server-Typen).
''' </summary>
<XmlType("DataType")>
Public Enum DataType
  None
  Unknown
  Bit
  Tinyint
  Smallint
  Int
  Bigint
  [Decimal]
  Float
  Datetime
  NVarchar
  Uniqueidentifier
  VarBinary
  Timestamp
End Enum

''' <summary>
''' Datentyp mit Grösse (Länge, bei Decimal die Genauigkeit; -1 = MAX) und Nachkommastellen.
''' </summary>
Public Class DataTypeInfo

  Public Sub New(dataType As DataType, size As Integer, scale As Integer)
    Me.DataType = dataType
    Me.Size = size
    Me.Scale = scale
  End Sub

  Public ReadOnly Property DataType As DataType
  Public ReadOnly Property Size As Integer
  Public ReadOnly Property Scale As Integer

End Class

Public Module DataTypeExtensions

  ''' <summary>
  ''' Der .NET-Typ, in dem die Werte einer Spalte dieses Typs gelesen werden.
  ''' </summary>
  <Extension()>
  Public Function GetNetType(dataType As DataType) As Type
    Select Case dataType
      Case DataType.Bit : Return GetType(Boolean)
      Case DataType.Tinyint : Return GetType(Byte)
      Case DataType.Smallint : Return GetType(Short)
      Case DataType.Int : Return GetType(Integer)
      Case DataType.Bigint : Return GetType(Long)
      Case DataType.Decimal : Return GetType(Decimal)
      Case DataType.Float : Return GetType(Double)
      Case DataType.Datetime : Return GetType(Date)
      Case DataType.Uniqueidentifier : Return GetType(Guid)
      Case DataType.VarBinary, DataType.Timestamp : Return GetType(Byte())
      Case Else : Return GetType(String)
    End Select
  End Function

End Module

''' <summary>
''' Eine Spalte einer Tabelle.
''' </summary>
<Serializable()>
<XmlType()>
Public Class Column
  Inherits BaseObject

  <XmlAttribute()>
  Public Property Name As String
    Get
      Return GetData(Of String)("Name", "")
    End Get
    Set(value As String)
      SetData(Of String)("Name", value)
    End Set
  End Property

  ''' <summary>
  ''' Position der Spalte in der Tabelle (Reihenfolge im CREATE TABLE und in den Schlüsseln).
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue(0)>
  Public Property Number As Integer
    Get
      Return GetData(Of Integer)("Number", 0)
    End Get
    Set(value As Integer)
      SetData(Of Integer)("Number", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(DataType.None)>
  Public Property DataType As DataType
    Get
      Return GetData(Of DataType)("DataType", DataType.None)
    End Get
    Set(value As DataType)
      SetData(Of DataType)("DataType", value)
    End Set
  End Property

  ''' <summary>
  ''' Länge (NVarchar, VarBinary; -1 = MAX) oder Genauigkeit (Decimal).
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue(0)>
  Public Property Size As Integer
    Get
      Return GetData(Of Integer)("Size", 0)
    End Get
    Set(value As Integer)
      SetData(Of Integer)("Size", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(0)>
  Public Property Scale As Integer
    Get
      Return GetData(Of Integer)("Scale", 0)
    End Get
    Set(value As Integer)
      SetData(Of Integer)("Scale", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(True)>
  Public Property AllowNull As Boolean
    Get
      Return GetData(Of Boolean)("AllowNull", True)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("AllowNull", value)
    End Set
  End Property

  ''' <summary>
  ''' Die Spalte gehört zum Primärschlüssel.
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue(False)>
  Public Property IsKey As Boolean
    Get
      Return GetData(Of Boolean)("IsKey", False)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("IsKey", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(False)>
  Public Property IsUniqueKey As Boolean
    Get
      Return GetData(Of Boolean)("IsUniqueKey", False)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("IsUniqueKey", value)
    End Set
  End Property

  ''' <summary>
  ''' Standardwert als Wert (z.B. 0 oder Text); er wird als SQL-Literal des Spaltentyps geschrieben.
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue("")>
  Public Property DefaultValue As String
    Get
      Return GetData(Of String)("DefaultValue", "")
    End Get
    Set(value As String)
      SetData(Of String)("DefaultValue", value)
    End Set
  End Property

  ''' <summary>
  ''' Standardwert als SQL-Ausdruck (z.B. getdate()); er hat Vorrang vor DefaultValue.
  ''' </summary>
  <XmlAttribute()>
  <DefaultValue("")>
  Public Property DefaultValueExpression As String
    Get
      Return GetData(Of String)("DefaultValueExpression", "")
    End Get
    Set(value As String)
      SetData(Of String)("DefaultValueExpression", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue("")>
  Public Property Description As String
    Get
      Return GetData(Of String)("Description", "")
    End Get
    Set(value As String)
      SetData(Of String)("Description", value)
    End Set
  End Property

  <XmlAttribute()>
  <DefaultValue(False)>
  Public Property Deleted As Boolean
    Get
      Return GetData(Of Boolean)("Deleted", False)
    End Get
    Set(value As Boolean)
      SetData(Of Boolean)("Deleted", value)
    End Set
  End Property

  <XmlIgnore()>
  <Browsable(False)>
  Public ReadOnly Property Table As Table
    Get
      Return TryCast(Parent, Columns)?.Table
    End Get
  End Property

  Public Function GetDataTypeInfo() As DataTypeInfo
    Return New DataTypeInfo(DataType, Size, Scale)
  End Function

  ''' <summary>
  ''' Der Standardwert als SQL-Ausdruck, wie ihn CREATE TABLE und das Kopieren der Daten brauchen:
  ''' DefaultValueExpression, sonst DefaultValue als Literal des Spaltentyps, sonst Nothing.
  ''' </summary>
  Public Function GetDefaultValueWhenRequired() As String
    If Not String.IsNullOrWhiteSpace(DefaultValueExpression) Then Return DefaultValueExpression
    If String.IsNullOrWhiteSpace(DefaultValue) Then Return Nothing
    Return SqlSringHelper.SqlGetValueString(DefaultValue, DataType.GetNetType())
  End Function

  Public Overrides Function ToString() As String
    Return Name
  End Function

End Class

''' <summary>
''' Die Spalten einer Tabelle.
''' </summary>
<Serializable()>
Public Class Columns
  Inherits BaseObjects(Of Column)

  <NonSerialized()> Private ReadOnly _table As Table

  Friend Sub New(table As Table)
    _table = table
  End Sub

  Public ReadOnly Property Table As Table
    Get
      Return _table
    End Get
  End Property

  Public Overloads Function Find(name As String) As Column
    Return Me.FirstOrDefault(Function(itm) String.Equals(itm.Name, name, StringComparison.OrdinalIgnoreCase))
  End Function

  Public Overloads Function Find(number As Integer) As Column
    Return Me.FirstOrDefault(Function(itm) itm.Number = number)
  End Function

  Public Function Exists(name As String) As Boolean
    Return Find(name) IsNot Nothing
  End Function

End Class
