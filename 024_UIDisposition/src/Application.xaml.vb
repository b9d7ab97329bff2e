''' <summary>
''' WPF application class whose Info property builds a new AssemblyInfo for the executing assembly
''' on every read, so callers get assembly metadata without caching.
''' </summary>
Friend Class Application
    Inherits System.Windows.Application

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo

        <System.Diagnostics.DebuggerHidden()>
        Get
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get

    End Property
End Class
