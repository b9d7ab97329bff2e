''' <summary>
''' Stores window position and size information for the application.
''' </summary>
Friend Class UiSettings
    Private _WindowPositions As Dictionary(Of String, WindowPosition)
    ''' <summary>
    ''' Initializes a new instance of the <see cref="UiSettings"/> class.
    ''' </summary>
    Public Sub New()
        ' The empty dictionary lets a default instance made by New T() take window entries at
        ' once. A file holding "WindowPositions": null still leaves Nothing here.
        WindowPositions = New Dictionary(Of String, WindowPosition)
    End Sub
    ''' <summary>
    ''' Gets or sets the collection of window positions.
    ''' </summary>
    ''' <value>A dictionary with the ViewID as key and <see cref="WindowPosition"/> as value.</value>
    ''' <returns>A dictionary containing window positions indexed by ViewID.</returns>
    Public Property WindowPositions As Dictionary(Of String, WindowPosition)
        Get
            Return _WindowPositions
        End Get
        Set(value As Dictionary(Of String, WindowPosition))
            _WindowPositions = value
        End Set
    End Property
End Class
