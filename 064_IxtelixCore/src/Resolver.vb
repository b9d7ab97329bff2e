Imports System.IO
Imports System.Deployment.Application

Public Module Resolver

    ''' <summary>
    ''' Module-level, so repeated AddResolveEventHandler calls register once and keep the first
    ''' assembly argument.
    ''' </summary>
    Private IsResolveEventAdded As Boolean
    Private executingAssemblies As System.Reflection.Assembly

    Public Sub AddResolveEventHandler(Optional execAssemblies As System.Reflection.Assembly = Nothing)

        If IsResolveEventAdded Then Exit Sub

        executingAssemblies = execAssemblies
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveEventHandler
        IsResolveEventAdded = True

    End Sub

    ''' <summary>
    ''' Probes for "&lt;simple name&gt;.dll" in the folder of the reference assembly, defaulting to
    ''' the executing one, and returns Nothing when no file exists so the load fails as usual.
    ''' </summary>
    Private Function ResolveEventHandler(sender As Object, args As ResolveEventArgs) As System.Reflection.Assembly

        ' Resolved on first use and then kept in the module field.
        If executingAssemblies Is Nothing Then
            executingAssemblies = System.Reflection.Assembly.GetExecutingAssembly
        End If

        Dim referredAssemblies() As System.Reflection.AssemblyName = executingAssemblies.GetReferencedAssemblies()
        Dim resultAssembly As System.Reflection.Assembly = Nothing
        Dim assemblyDir As String = Path.GetDirectoryName(executingAssemblies.Location)

        ' Referenced or not, the probed path is the same file; the fallback below covers names
        ' that are not references.
        For Each k In referredAssemblies
            If GetAssemblyFileName(k.FullName) = GetAssemblyFileName(args.Name) Then
                Dim refPath As String = Path.Combine(assemblyDir, GetAssemblyFileName(args.Name))
                If File.Exists(refPath) Then resultAssembly = System.Reflection.Assembly.LoadFrom(refPath)
                Exit For
            End If
        Next

        If resultAssembly Is Nothing Then
            Dim assemblyPath As String = Path.Combine(assemblyDir, GetAssemblyFileName(args.Name))
            If File.Exists(assemblyPath) Then
                resultAssembly = System.Reflection.Assembly.LoadFrom(assemblyPath)
            End If
        End If

        Return resultAssembly

    End Function

    ''' <summary>
    ''' Example: "MyLib, Culture=neutral" gives "MyLib.dll", "MyLib" also gives "MyLib.dll", and a
    ''' blank name gives Nothing.
    ''' </summary>
    Private Function GetAssemblyFileName(name As String) As String

        If String.IsNullOrWhiteSpace(name) Then Return Nothing

        Dim pos As Integer = name.IndexOf(",", StringComparison.Ordinal)

        Dim tmpName As String
        If pos > -1 Then
            tmpName = name.Substring(0, pos) + ".dll"
        Else
            tmpName = name + ".dll"
        End If

        Return tmpName

    End Function

End Module
