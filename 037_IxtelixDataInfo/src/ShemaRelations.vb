' Groups per-column foreign key rows into relations, each holding its column pairs.
' ShemaRelations.Add finds or creates a relation by name, primary key table and foreign key table.
' It then passes the same row to RelColumns.Add, which keeps one entry per column pair. Lookups
' ignore case under the invariant culture, while Equals and the comparers each use different keys,
' as noted at each one.
Option Strict On
Option Explicit On

Public Class ShemaRelations
	Inherits List(Of ShemaRelation)

	''' <summary>
	''' IsDisabled and IsNotTrusted come from the first row of a relation; later rows with the same
	''' key only add columns. Find throws on a blank name or table name, so such a row fails here.
	''' </summary>
	Friend Overloads Sub Add(fk As ForeignKey)
           If (fk Is Nothing) Then
               Throw New ArgumentNullException("fk")
           End If

           Dim rel As ShemaRelation = Me.Find(fk.Name(), fk.PKTableName(), fk.FKTableName())
		If (rel Is Nothing) Then
			rel = New ShemaRelation(fk.DBAppType()) With {.Name = fk.Name(), .PKTableName = fk.PKTableName(), .FKTableName = fk.FKTableName(),
														 .IsDisabled = fk.IsDisabled(), .IsNotTrusted = fk.IsNotTrusted()}
			MyBase.Add(rel)
		End If
		' Runs for every row, whether the relation is new or not, so each column of a multi-column
		' key reaches its relation.
		rel.Columns().Add(fk)
	End Sub

	''' <summary>
	''' Returns the first relation matching all three keys, ignoring case, or Nothing if there is
	''' none. Blank arguments raise ArgumentNullException rather than returning Nothing.
	''' </summary>
	Public Function Find(name As String, pkTblName As String, fkTblName As String) As ShemaRelation
           If (String.IsNullOrWhiteSpace(name)) Then
               Throw New ArgumentNullException("name")
           End If
           If (String.IsNullOrWhiteSpace(pkTblName)) Then
               Throw New ArgumentNullException("pkTblName")
           End If
           If (String.IsNullOrWhiteSpace(fkTblName)) Then
               Throw New ArgumentNullException("fkTblName")
           End If

           Return (From itm As ShemaRelation In Me
				Where String.Equals(itm.Name(), name, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(itm.PKTableName(), pkTblName, StringComparison.InvariantCultureIgnoreCase) _
					AndAlso String.Equals(itm.FKTableName(), fkTblName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
	End Function

	''' <summary>
	''' Uses the same match as Find but reports only whether one exists.
	''' </summary>
	Public Function Exists(name As String, pkTblName As String, fkTblName As String) As Boolean
           If (String.IsNullOrWhiteSpace(name)) Then
               Throw New ArgumentNullException("name")
           End If
           If (String.IsNullOrWhiteSpace(pkTblName)) Then
               Throw New ArgumentNullException("pkTblName")
           End If
           If (String.IsNullOrWhiteSpace(fkTblName)) Then
               Throw New ArgumentNullException("fkTblName")
           End If

           Return (From itm As ShemaRelation In Me
				Where String.Equals(itm.Name(), name, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(itm.PKTableName(), pkTblName, StringComparison.InvariantCultureIgnoreCase) _
					AndAlso String.Equals(itm.FKTableName(), fkTblName, StringComparison.InvariantCultureIgnoreCase)).Count() > 0
	End Function
End Class

   
Public Class ShemaRelation
	Inherits BaseDBObject
	Implements IComparable(Of ShemaRelation)

       Sub New(dbAppType As DBAppType)
           MyBase.New(dbAppType)
           ' Created once here and exposed read-only, so the column list can be filled but never
           ' replaced.
           Me._Columns = New RelColumns()
       End Sub

       Public Property Name() As String
       Public Property PKTableName() As String
       Public Property FKTableName() As String

       Public Property IsDisabled() As Boolean
       Public Property IsNotTrusted() As Boolean

	Private ReadOnly _Columns As RelColumns
	Public ReadOnly Property Columns() As RelColumns
		Get
			Return Me._Columns
		End Get
	End Property
	'-----------------------------------------------------------------------
	Public Overrides Function ToString() As String
		Return Me.Name
	End Function

	''' <summary>
	''' Only the two table names decide equality, ignoring case under the current culture. Two
	''' constraints with different names between the same tables therefore count as equal, unlike
	''' Find, which also checks the name.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		' If parameter cannot be cast to ShemaRelation return false.
		If (obj Is Nothing OrElse Not [GetType]().Equals(obj.[GetType]())) Then
			Return False
		End If

		' Return true if the fields match:
		Dim obj2 As ShemaRelation = DirectCast(obj, ShemaRelation)
		If Not String.Equals(Me.PKTableName(), obj2.PKTableName(), StringComparison.CurrentCultureIgnoreCase) Then
			Return False
		End If
		If Not String.Equals(Me.FKTableName(), obj2.FKTableName(), StringComparison.CurrentCultureIgnoreCase) Then
			Return False
		End If

		Return True
	End Function

	Public Function CompareTo(other As ShemaRelation) As Integer Implements IComparable(Of ShemaRelation).CompareTo
		Return ShemaRelation.Compare(Me, other)
	End Function

	''' <summary>
	''' Nothing sorts before any relation: Compare(Nothing, x) is -1 and Compare(Nothing, Nothing)
	''' is 0. Otherwise Name decides first, then primary key table, then foreign key table, using
	''' culture-sensitive, case-sensitive String.Compare.
	''' </summary>
	Public Shared Function Compare(a As ShemaRelation, b As ShemaRelation) As Integer
		If (a Is Nothing) Then
			If (b Is Nothing) Then
				Return 0
			Else
				Return -1
			End If
		ElseIf (b Is Nothing) Then
			Return 1
		Else
			Dim ret As Integer = String.Compare(a.Name(), b.Name())
			If (ret <> 0) Then
				Return ret
			Else
				ret = String.Compare(a.PKTableName(), b.PKTableName())
				If (ret <> 0) Then
					Return ret
				Else
					ret = String.Compare(a.FKTableName(), b.FKTableName())
					Return ret
				End If
			End If
		End If
	End Function
End Class

Public Class RelColumns
	Inherits List(Of RelColumn)

	''' <summary>
	''' A repeated column pair is ignored, so adding the same row twice leaves one entry, and
	''' Sequence is taken from the first row. Find throws if either column name is blank.
	''' </summary>
	Friend Overloads Sub Add(fk As ForeignKey)
           If (fk Is Nothing) Then
               Throw New ArgumentNullException("fk")
           End If

           Dim col As RelColumn = Me.Find(fk.PKColumnName(), fk.FKColumnName())
		If (col Is Nothing) Then
			col = New RelColumn(fk.DBAppType) With {.PKColumnName = fk.PKColumnName, .FKColumnName = fk.FKColumnName, .Sequence = fk.Sequence}
			MyBase.Add(col)
		End If
	End Sub

	''' <summary>
	''' Matches on both column names, ignoring case under the invariant culture, and returns Nothing
	''' when absent.
	''' </summary>
	Public Function Find(pkColName As String, fkColName As String) As RelColumn
           If (String.IsNullOrWhiteSpace(pkColName)) Then
               Throw New ArgumentNullException("pkColName")
           End If
           If (String.IsNullOrWhiteSpace(fkColName)) Then
               Throw New ArgumentNullException("fkColName")
           End If

           Return (From itm As RelColumn In Me
				Where String.Equals(itm.PKColumnName(), pkColName, StringComparison.InvariantCultureIgnoreCase) AndAlso String.Equals(itm.FKColumnName(), fkColName, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault()
	End Function
End Class

Public Class RelColumn
	Inherits BaseDBObject
	Implements IComparable(Of RelColumn)

       Sub New(dbAppType As DBAppType)
           MyBase.New(dbAppType)
       End Sub

       Public Property PKColumnName() As String
       Public Property FKColumnName() As String
       Public Property Sequence() As Integer

	Public Overrides Function ToString() As String
           Return Me.PKColumnName() & " / " & Me.FKColumnName()
       End Function

	''' <summary>
	''' Equal when both column names match, ignoring case under the current culture; Sequence is not
	''' compared.
	''' </summary>
	Public Overrides Function Equals(obj As Object) As Boolean
		' If parameter cannot be cast to RelColumn return false.
		If (obj Is Nothing OrElse Not [GetType]().Equals(obj.[GetType]())) Then
			Return False
		End If

		' Return true if the fields match:
		Dim col As RelColumn = CType(obj, RelColumn)
		If Not String.Equals(Me.PKColumnName(), col.PKColumnName(), StringComparison.CurrentCultureIgnoreCase) Then
			Return False
		End If
		If Not String.Equals(Me.FKColumnName(), col.FKColumnName(), StringComparison.CurrentCultureIgnoreCase) Then
			Return False
		End If

		Return True
	End Function

	' -----------------------------------------------------------------------
	Public Function CompareTo(other As RelColumn) As Integer Implements IComparable(Of RelColumn).CompareTo
		Return RelColumn.Compare(Me, other)
	End Function

	''' <summary>
	''' Sequence orders first and is compared numerically: sequences 1 and 2 give -1 whatever the
	''' names. Equal sequences fall back to the primary key column name, then the foreign key column
	''' name. Nothing sorts first, as in ShemaRelation.Compare.
	''' </summary>
	Public Shared Function Compare(a As RelColumn, b As RelColumn) As Integer
		If (a Is Nothing) Then
			If (b Is Nothing) Then
				Return 0
			Else
				Return -1
			End If
		ElseIf (b Is Nothing) Then
			Return 1
		Else
			Dim ret As Integer
			If (a.Sequence() < b.Sequence()) Then
				ret = -1
			ElseIf (a.Sequence() > b.Sequence()) Then
				ret = 1
			Else
				ret = 0
			End If

			If (ret <> 0) Then
				Return ret
			Else
				ret = String.Compare(a.PKColumnName(), b.PKColumnName())
				If (ret <> 0) Then
					Return ret
				Else
					ret = String.Compare(a.FKColumnName(), b.FKColumnName())
					Return ret
				End If
			End If
		End If
	End Function
End Class
