''' <summary>
''' Abstract base that keeps the DBAppType passed to its constructor and exposes it read-only;
''' subclasses cannot change it afterwards.
''' </summary>
Public MustInherit Class BaseDBObject
    Public Sub New(appType As DBAppType)
        Me._DBAppType = appType
    End Sub

    Private _DBAppType As DBAppType

    Public ReadOnly Property DBAppType As DBAppType
        Get
            Return _DBAppType
        End Get
    End Property
End Class
