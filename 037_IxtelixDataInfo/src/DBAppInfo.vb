''' <summary>
''' Holds a database product's name, version and DBAppType, set only through the constructor and
''' exposed only through read-only properties; GetDBAppInfo builds one from a connection's schema
''' data.
''' </summary>
Public Structure DBAppInfo
    Private _Name As String
    Private _Version As String
    Private _Type As DBAppType

    Public Sub New(name As String, version As String, type As DBAppType)
        Me._Name = name
        Me._Version = version
        Me._Type = type
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property
    Public ReadOnly Property Version As String
        Get
            Return _Version
        End Get
    End Property
    Public ReadOnly Property Type As DBAppType
        Get
            Return _Type
        End Get
    End Property
End Structure
