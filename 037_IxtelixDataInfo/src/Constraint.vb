''' <summary>
''' Represents a constraint of a database table.
''' </summary>
Public Class Constraint
    Inherits BaseDBObject

    ''' <summary>
    ''' Initialisiert eine neue Instanz der 
    ''' <see cref="Constraint"/>-Klasse.
    ''' </summary>
    ''' <param name="dbAppType">The parent <see cref="DBAppType"/>.</param>
    Public Sub New(dbAppType As DBAppType)
        ' The DBAppType is only handed to BaseDBObject. All properties are unchecked
        ' auto-properties and stay Nothing until set.
        MyBase.New(dbAppType)
    End Sub

    ''' <summary>
    ''' Gets or sets the the owning table name.
    ''' </summary>
    ''' <value>The table name.</value>
    ''' <returns>The parent table.</returns>
    Public Property TableName As String

    ''' <summary>
    ''' Gets the column name of the constraint.
    ''' </summary>
    ''' <value>The column name.</value>
    ''' <returns>The name of the column name.</returns>
    Public Property ColumnName As String

    ''' <summary>
    ''' Gets or sets the constraint name.
    ''' </summary>
    ''' <value>The constraint name.</value>
    ''' <returns>The constraint name.</returns>
    Public Property Name As String

    ''' <summary>
    ''' Gets the definition of the constraint.
    ''' </summary>
    ''' <value>The definition of the constraint.</value>
    ''' <returns>The definition of the constraint.</returns>
    Public Property Definition As String
End Class
