
''' <summary>
''' Represents a foreign key constraint in a database table.
''' </summary>
Public Class ForeignKey
    Inherits BaseDBObject
    Implements IComparable(Of ForeignKey)

    Public Sub New(dbAppType As DBAppType)
        MyBase.New(dbAppType)
    End Sub

    ''' <summary>
    ''' Gets the foreign key name.
    ''' </summary>
    ''' <value>The constraint name.</value>
    ''' <returns>The foreign key name.</returns>
    Public Property Name As String

    ''' <summary>
    ''' Gets the primary key table name.
    ''' </summary>
    ''' <value>The primary key table name.</value>
    ''' <returns>The name related tabel name.</returns>
    Public Property PKTableName As String

    ''' <summary>
    ''' Gets the primary key column name.
    ''' </summary>
    ''' <value>The primary key column name.</value>
    ''' <returns>The name of the primary key column.</returns>
    Public Property PKColumnName As String

    ''' <summary>
    ''' Gets the primary key constraint table name.
    ''' </summary>
    ''' <value>The primary constraint key table name.</value>
    ''' <returns>The name of the constrained key table name.</returns>
    Public Property FKTableName As String

    ''' <summary>
    ''' Gets the foreign key column name.
    ''' </summary>
    ''' <value>The foreign key column name.</value>
    ''' <returns>The foreign key column name.</returns>
    Public Property FKColumnName As String

    ''' <summary>
    ''' Gets the disabled flag.
    ''' </summary>
    ''' <value>The disabled flag.</value>
    ''' <returns>The state of disabled.</returns>
    Public Property IsDisabled As Boolean

    ''' <summary>
    ''' Gets (or sets) the NOT TRUSTED flag
    ''' NOT TRUSTED foreign keys are disabled when detached
    ''' then re-attached.  This allows for data-load operations
    ''' between the detach and reattach.  However, this also
    ''' means that foreign key constraints are much slower
    ''' </summary>
    ''' <value>The flag to set is NOT TRUSTED.</value>
    ''' <returns>The state of NOT TRUSTED.</returns>
    Public Property IsNotTrusted As Boolean


    ''' <summary>
    ''' Gets (or sets) the Sequence
    ''' </summary>
    ''' <value>Sequence</value>
    ''' <returns>Sequence</returns>
    Public Property Sequence As Integer


    ''' <summary>
    ''' Return name as string
    ''' </summary>
    ''' <returns>System.String that represents this instance.</returns>
    Public Overrides Function ToString() As String
        ' Returns Nothing when Name is unset.
        Return Me.Name
    End Function

    ''' <summary>
    ''' Vergleich des ForeignKeys anhand der Kennungen auf gleich (nicht Referenzvergleich).
    ''' Dies ist notwendig, wenn FKs allgemeine ausgetauscht werden.
    ''' z.B. PKTable teilen sich verschiedene FKTables mit der gleichen Tabelle auf.
    ''' </summary>
    ''' <param name="obj">Object to compare</param>
    ''' <returns>Compare result</returns>
    Public Overrides Function Equals(obj As Object) As Boolean
        ' Only an instance of exactly the same type can be equal, so a subclass instance never
        ' equals a ForeignKey.
        If obj Is Nothing OrElse Me.GetType().Equals(obj.GetType()) = False Then
            Return False
        End If

        ' Casting the object to a ForeignKey
        Dim fk As ForeignKey = DirectCast(obj, ForeignKey)
        ' Equality uses only the two table names and two column names, ignoring case under the
        ' current culture. Name, Sequence, IsDisabled and IsNotTrusted play no part.
        If String.Equals(Me.PKTableName, fk.PKTableName, StringComparison.CurrentCultureIgnoreCase) = False Then
            Return False
        End If

        If String.Equals(Me.PKColumnName, fk.PKColumnName, StringComparison.CurrentCultureIgnoreCase) = False Then
            Return False
        End If

        If String.Equals(Me.FKTableName, fk.FKTableName, StringComparison.CurrentCultureIgnoreCase) = False Then
            Return False
        End If

        If String.Equals(Me.FKColumnName, fk.FKColumnName, StringComparison.CurrentCultureIgnoreCase) = False Then
            Return False
        End If

        Return True
    End Function

    Public Function CompareTo(other As ForeignKey) As Integer Implements IComparable(Of ForeignKey).CompareTo
        Return ForeignKey.Compare(Me, other)
    End Function


    ''' <summary>
    ''' Vergleichen zweier Tabellenbeschreibungen.
    ''' </summary>
    ''' <param name="a">Vergleichsobjekt</param>
    ''' <param name="b">Vergleichsobjekt</param>
    ''' <returns>Vergleichsergebnis</returns>
    Public Shared Function Compare(a As ForeignKey, b As ForeignKey) As Integer
        ' Order: Name, PKTableName, Sequence, PKColumnName, FKTableName, FKColumnName. Nothing
        ' sorts before any key, and two Nothing values compare equal.
        Dim shift As Integer = 0
        If a Is Nothing Then
            If b Is Nothing Then
                Return 0
            End If
            Return -1
        ElseIf b Is Nothing Then
            Return 1
        End If

        ' String.Compare here is case-sensitive, so two keys equal under Equals can still compare
        ' unequal when their names differ only in case.
        shift = [String].Compare(a.Name, b.Name)

        If shift <> 0 Then
            Return shift
        End If

        shift = [String].Compare(a.PKTableName, b.PKTableName)

        If shift <> 0 Then
            Return shift
        End If

        ' Compared with < and > instead of subtraction, which cannot overflow.
        If a.Sequence < b.Sequence Then
            shift = -1
        ElseIf a.Sequence > b.Sequence Then
            shift = 1
        Else
            shift = 0
        End If

        If shift <> 0 Then
            Return shift
        End If

        shift = [String].Compare(a.PKColumnName, b.PKColumnName)

        If shift <> 0 Then
            Return shift
        End If

        shift = [String].Compare(a.FKTableName, b.FKTableName)

        If shift <> 0 Then
            Return shift
        End If

        shift = [String].Compare(a.FKColumnName, b.FKColumnName)
        Return shift
    End Function

End Class
