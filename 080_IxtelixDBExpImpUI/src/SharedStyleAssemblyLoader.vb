Imports System.Reflection

Friend NotInheritable Class SharedStyleAssemblyLoader
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Called before any window is created. Assembly.Load throws if either assembly with this exact
    ''' version and key cannot be found.
    ''' </summary>
    Public Shared Sub EnsureLoaded()
        Assembly.Load("Ixtelix.Windows.Styles.Modern, Version=9.0.0.0, Culture=neutral, PublicKeyToken=b88215991d32980e")
        Assembly.Load("Ixtelix.Windows.Styles.Classic, Version=9.0.0.0, Culture=neutral, PublicKeyToken=b88215991d32980e")
    End Sub

End Class
