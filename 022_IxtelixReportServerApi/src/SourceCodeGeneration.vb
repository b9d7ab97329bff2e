Imports Microsoft.VisualBasic
Imports System.CodeDom
Imports System.IO
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Text

''' <summary>
''' Writes a VB source file VariableExtensions.vb from parameter metadata: an enum with one member
''' per variable-type parameter, and a module whose method turns an enum member back into its "@"
''' variable name.
''' </summary>
Friend Class SourceCodeGeneration

    Public Shared Function GenerateSourceCode(paramsTypes As ParameterTypes, enumTypeName As String, filePath As String) As Boolean
        ' Create the Code Graph
        Dim ccu As New CodeCompileUnit()
        ' With AllowLateBound set to False, the VB code generator writes Option Strict On at the
        ' top of the generated file.
        ccu.UserData("AllowLateBound") = False

        ' Create a namespace to hold the class 
        Dim ns As New CodeNamespace()

        Dim varsEnum As New CodeTypeDeclaration(enumTypeName)
        varsEnum.IsEnum = True


        For Each item As ParameterType In paramsTypes
            If item.ParType = ParType.Variable Then
                ' The enum member is the variable name without its leading "@". For example,
                ' AppVarName "@Kunde" becomes the member Kunde, and its XML doc summary is the
                ' DisplayName.
                Dim field1 As New CodeMemberField(enumTypeName, RemoveFirstSymbol(item.AppVarName))
                Dim builder1 As New StringBuilder
                builder1.AppendLine("<summary>")
                builder1.AppendLine(item.DisplayName)
                builder1.Append("</summary>")
                Dim method1Summary As New CodeCommentStatement(builder1.ToString, True)
                field1.Comments.Add(method1Summary)
                varsEnum.Members.Add(field1)
            End If
        Next

        'namespace addieren
        ns.Types.Add(varsEnum)

        Dim varsModule As New CodeTypeDeclaration("VariableExtensions")
        varsModule.IsClass = True
        varsModule.TypeAttributes = TypeAttributes.NotPublic
        ' The "Module" user data makes the VB generator write this type as a Module instead of a
        ' Class.
        varsModule.UserData.Add("Module", True)

        ''Add the new member to the class.
        Dim method2 As New CodeMemberMethod()
        ''Set the members attributes and return type.
        method2.Attributes = MemberAttributes.FamilyAndAssembly
        ' The generated body returns "@" + variable.ToString(). This puts back the "@" that
        ' RemoveFirstSymbol stripped, so Kunde yields "@Kunde".
        method2.Name = "GetRptVariableName"
        method2.ReturnType = New CodeTypeReference("System.String")
        method2.Parameters.Add(New CodeParameterDeclarationExpression(enumTypeName, "variable"))

        ' Set the method body to a snippet of code.
        Dim methodContents As New CodeSnippetExpression("""@"" + " & CodeToString(New CodeArgumentReferenceExpression("variable")) & ".ToString()")

        ' Add a return statement that returns the variable name
        ' to the method body
        method2.Statements.Add(New CodeMethodReturnStatement(methodContents))
        varsModule.Members.Add(method2)

        'namespace addieren
        ns.Types.Add(varsModule)

        'Assembly addieren
        ccu.Namespaces.Add(ns)


        Dim Compiler As New Microsoft.VisualBasic.VBCodeProvider()
        ' Write the code to disk in the given directory.
        Dim SourceFile As String = Path.Combine(filePath, "VariableExtensions.vb")
        Dim success As Boolean = True
        Try
            ' The file is opened with append set to False, so an existing file is overwritten, and
            ' it is written as UTF-8. Any exception is rethrown to the caller. On success the
            ' result is True.
            Using sw As New StreamWriter(SourceFile, False, Encoding.UTF8)
                Compiler.GenerateCodeFromCompileUnit(ccu, sw, GetGeneratorOptions())
                sw.Close()
            End Using
        Catch ex As Exception
            success = False
            Throw
        End Try
        Return success
    End Function


    ''' <summary>
    ''' Renders a single CodeDOM expression as VB text. The argument reference "variable" renders as
    ''' the bare name, which is then spliced into the snippet.
    ''' </summary>
    Private Shared Function CodeToString(expr As CodeExpression) As String
        Dim result As String
        Dim provider As New VBCodeProvider()

        Using writer As TextWriter = New StringWriter()
            provider.GenerateCodeFromExpression(expr, writer, New CodeGeneratorOptions())
            result = writer.ToString()
        End Using

        Return result
    End Function

    Private Shared Function GetGeneratorOptions() As CodeGeneratorOptions
        Dim options As New CodeGeneratorOptions()
        options.BlankLinesBetweenMembers = False
        options.IndentString = vbTab
        ' VerbatimOrder keeps members in the order they were added, so the enum members follow the
        ' order of paramsTypes.
        options.VerbatimOrder = True
        Return options
    End Function


    ''' <summary>
    ''' Only one leading "@" is removed, and null or blank text is returned unchanged.
    ''' </summary>
    Private Shared Function RemoveFirstSymbol(text As String) As String
        If String.IsNullOrWhiteSpace(text) Then
            Return text
        End If
        If text.StartsWith("@") Then
            Return text.Substring(1)
        End If
        Return text
    End Function

End Class
