Imports System.Reflection

Friend NotInheritable Class SharedStyleAssemblyLoader
    Private Sub New()
    End Sub

    ''' <summary>
    ''' The maker's key is not in this tree: the two style assemblies, built unsigned as version
    ''' 9.0.0.0, are resolved to the files of these names beside the program, and nothing else is.
    ''' </summary>
    Shared Sub New()
        AddHandler AppDomain.CurrentDomain.AssemblyResolve,
            Function(sender As Object, e As ResolveEventArgs) As Assembly
                Dim name As String = New AssemblyName(e.Name).Name
                If name <> "Ixtelix.Windows.Styles.Modern" AndAlso name <> "Ixtelix.Windows.Styles.Classic" Then Return Nothing
                Dim path As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name & ".dll")
                Return If(IO.File.Exists(path), Assembly.LoadFrom(path), Nothing)
            End Function
    End Sub

    ''' <summary>
    ''' Called before any window is created. Assembly.Load throws if either assembly with this exact
    ''' version and key cannot be found, here or (above) beside the program.
    ''' </summary>
    Public Shared Sub EnsureLoaded()
        Assembly.Load("Ixtelix.Windows.Styles.Modern, Version=9.0.0.0, Culture=neutral, PublicKeyToken=b88215991d32980e")
        Assembly.Load("Ixtelix.Windows.Styles.Classic, Version=9.0.0.0, Culture=neutral, PublicKeyToken=b88215991d32980e")
    End Sub

End Class
