''' <summary>
''' Represents an extended property.
''' </summary>
Public Class ExtendedProperty
    Inherits BaseDBObject

    ''' <summary>
    ''' Initialisiert eine neue Instanz der 
    ''' <see cref="ExtendedProperty"/>-Klasse.
    ''' </summary>
    ''' <param name="dbAppType">The parent <see cref="DBAppType"/>.</param>
    Public Sub New(dbAppType As DBAppType)
        ' The DBAppType is only handed to BaseDBObject. All properties are unchecked
        ' auto-properties and stay Nothing until set.
        MyBase.New(dbAppType)
    End Sub

    ''' <summary>
    ''' Gets or sets the schema (useful in queries, format: owner.name).
    ''' </summary>
    ''' <value>Wert</value>
    ''' <returns>Gets the <see cref="ExtendedProperty">ExtendedProperty's</see> schema.</returns>
    Public Property Schema As String

    ''' <summary>
    ''' Gets the object name or the part of a table.
    ''' </summary>
    ''' <value>Wert</value>
    ''' <returns>Gets the object name or the part of a table.</returns>
    Public Property ObjectName As String

    ''' <summary>
    ''' Gets the column name.
    ''' </summary>
    ''' <value>Wert.</value>
    ''' <returns>Gets the column name.</returns>
    Public Property ColumnName As String


    ''' <summary>
    ''' Gets the extended property name.
    ''' </summary>
    ''' <value>Wert</value>
    ''' <returns>Gets the extended property name.</returns>
    Public Property Name As String

    ''' <summary>
    ''' Gets the extended property value.
    ''' </summary>
    ''' <value>Wert</value>
    ''' <returns>Gets the extended property value.</returns>
    Public Property Value As String

End Class
