''' <summary>
''' Captions of the toolbar commands shared by the UI parts (x:Static in their XAML), read from
''' Resources.resx.
''' </summary>
Public Class Resources

    Private Shared ReadOnly resourceMan As New Global.System.Resources.ResourceManager("UI.Common.Resources", GetType(Resources).Assembly)

    Public Shared ReadOnly Property CommandName_Refresh As String
        Get
            Return resourceMan.GetString("CommandName_Refresh")
        End Get
    End Property

End Class
