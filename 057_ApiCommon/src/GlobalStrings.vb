''' <summary>
''' Texte, die mehrere API-Teile gemeinsam verwenden (Ressource Api.Common.GlobalStrings).
''' </summary>
Public Class GlobalStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Friend Sub New()
    End Sub

    Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The ResourceManager is created on first use from the Api.Common.GlobalStrings
            ' resources in this class's assembly, then reused.
            If resourceMan Is Nothing Then
                resourceMan = New Global.System.Resources.ResourceManager("Api.Common.GlobalStrings", GetType(GlobalStrings).Assembly)
            End If
            Return resourceMan
        End Get
    End Property

    Public Shared ReadOnly Property ErrorSortNbrIsTooSmall() As String
        Get
            ' Looked up on each call in the current UI culture. GetString returns Nothing when the
            ' key is missing.
            Return ResourceManager.GetString("ErrorSortNbrIsTooSmall")
        End Get
    End Property

End Class
