' Generates a Visual Basic source file that declares a public partial type AppSettingsHelper, with
' one Get and one Set extension method for each used system parameter that has an internal
' function name. The same run also fills a resx file with one "not found" message per parameter.
' GenerateSourceCode filters and sorts the parameters, groups the generated methods into one
' #Region per module, writes the compile unit with VBCodeProvider, and then saves the resx. The
' other functions build the CodeDom statements: a null guard, an existence check, a read into tmp,
' a type check and a cast. The module field resxFile is shared state, so GenerateSourceCode must
' assign it before any method is built, because building each method adds resx entries.
Imports System.CodeDom
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Web

Friend Module SourceCodeGeneration

    ''' <summary>
    ''' Name of the first parameter of every generated method. The generated null check, the
    ''' ArgumentNullException message, the member calls and the doc-comment param tag all take it
    ''' from this constant, so they stay consistent.
    ''' </summary>
    Private Const ExtParamName As String = "appSettingsMngr"

    ''' <summary>
    ''' Assigned anew on each GenerateSourceCode call. UpdateResxFile writes into it while methods
    ''' are being built, so it stays Nothing until the first call.
    ''' </summary>
    Private resxFile As ResXResourceHandler 'Das Objekt für die Resx-Datei
    Private Path2ResxFile As String = "" 'Der Pfad zum Resx-Datei

    ''' <summary>
    ''' Erzeugt das Partial Classes Module für das Auslesen und Schreiben der Sys.Params.
    ''' </summary>
    ''' <param name="sysParams">Die Liste aller Sys.Params, für welche die Funktionen zum Auslesen und Schreiben generiert werden sollen.</param>
    ''' <param name="folderPath">Die Mapp, in welcher die Quelltextdatei abgelegt werden soll.</param>
    ''' <returns>
    ''' true - wenn das Module erstellt werden konnte;
    ''' false - sonst
    ''' </returns>
    Public Function GenerateSourceCode(sysParams As SystemParameters, folderPath As String) As Boolean

        If sysParams Is Nothing Then Throw New ArgumentNullException(NameOf(sysParams))
        If String.IsNullOrWhiteSpace(folderPath) Then Throw New ArgumentNullException(NameOf(folderPath))

        ' The generated code reads properties of a type named AppSettingsStrings, and the keys for
        ' those properties are written into this resx file.
        Path2ResxFile = Path.Combine(folderPath, "Resources", "AppSettingsStrings.resx")
        resxFile = New ResXResourceHandler(Path2ResxFile)

        ' Sorting by ModuleNbr keeps each module's parameters next to each other, which the region
        ' grouping below relies on. For example, module numbers 2,1,2 become 1,2,2, which gives
        ' two regions instead of three.
        Dim sysParams_List = sysParams.Where(Function(itm) itm.IsUsed AndAlso Not String.IsNullOrWhiteSpace(itm.InternalFuncName)).OrderBy(Function(itm) itm.ModuleNbr).ThenBy(Function(itm) itm.SortNbr).ToList

        ' Returns without writing any file. The resx handler has been created but is not saved.
        If sysParams_List.Count = 0 Then Return False

        Dim param_CodeType As New CodeTypeDeclaration("AppSettingsHelper")
        param_CodeType.IsClass = True
        param_CodeType.IsPartial = True
        param_CodeType.TypeAttributes = TypeAttributes.Public
        ' With this flag set, the VB generator emits a Module declaration instead of a Class.
        ' Extension methods in VB have to be declared in a module.
        param_CodeType.UserData.Add("Module", True)

        ' Set, um die Funktionen zu halten, die nach Modul kategorisiert werden sollen
        Dim functions As New CodeTypeMemberCollection

        ' Starts at 0, so parameters with ModuleNbr 0 at the start of the list never trigger the
        ' change branch. curModule stays Nothing for them, and their methods are added without a
        ' region.
        Dim curModuleNbr As Integer
        Dim curModule As SystemModule = Nothing

        For Each sysParam In sysParams_List

            ' A new module number closes the group collected so far. For example, going from
            ' module 1 to 3 wraps the methods of module 1 in a region before collecting those of
            ' module 3.
            If curModuleNbr <> sysParam.ModuleNbr Then
                curModuleNbr = sysParam.ModuleNbr

                If functions.Count > 0 Then
                    If curModule IsNot Nothing Then
                        ' The region starts on the group's first member and ends on its last one.
                        ' Because members come in Get/Set pairs, a group of two parameters spans
                        ' four methods, from GetA to SetB.
                        functions(0).StartDirectives.Add(New CodeRegionDirective(CodeRegionMode.Start, curModule.FullName))
                        functions(functions.Count - 1).EndDirectives.Add(New CodeRegionDirective(CodeRegionMode.End, curModule.FullName))
                    End If
                    param_CodeType.Members.AddRange(functions)
                    functions.Clear()
                End If

                ' Remembered for the group that now starts. Its region is written when the next
                ' change happens or after the loop ends.
                curModule = sysParam.Module
            End If

            ' Get and Set are always added as a pair, so each region covers both methods of a
            ' parameter.
            functions.Add(SourceCodeGeneration.CreateGetFunction(sysParam))
            functions.Add(SourceCodeGeneration.CreateSetFunction(sysParam))
        Next

        ' The last group is never closed inside the loop, so it is flushed here with the same
        ' region rules.
        If functions.Count > 0 Then
            If curModule IsNot Nothing Then
                functions(0).StartDirectives.Add(New CodeRegionDirective(CodeRegionMode.Start, curModule.FullName))
                functions(functions.Count - 1).EndDirectives.Add(New CodeRegionDirective(CodeRegionMode.End, curModule.FullName))
            End If
            param_CodeType.Members.AddRange(functions)
            functions.Clear()
        End If

        Dim param_Ns As New CodeNamespace
        ' Lets the bare attribute name "Extension" used in CreateGetFunction and CreateSetFunction
        ' resolve in the generated file.
        param_Ns.Imports.Add(New CodeNamespaceImport("System.Runtime.CompilerServices"))
        param_Ns.Types.Add(param_CodeType)

        Dim param_Unit As New CodeCompileUnit
        ' With AllowLateBound set to False, the VB generator writes Option Strict On at the top of
        ' the file.
        param_Unit.UserData("AllowLateBound") = False
        param_Unit.Namespaces.Add(param_Ns)

        Dim provider = New Microsoft.VisualBasic.VBCodeProvider

        ' An existing file is overwritten, because the StreamWriter below is opened with append
        ' set to False.
        Dim file_Path = Path.Combine(folderPath, "AppSettingsHelper.Partial.vb")

        Dim generateSuccess = True
        ' The catch block rethrows, so a write failure reaches the caller and the resx file below
        ' is not saved.
        Try
            Using writer As New StreamWriter(file_Path, False, System.Text.Encoding.UTF8)
                provider.GenerateCodeFromCompileUnit(param_Unit, writer, GetGeneratorOptions())

                writer.Close()
            End Using
        Catch ex As Exception
            generateSuccess = False
            Throw
        End Try


        ' Saved only after the source file has been written. It holds every entry that
        ' UpdateResxFile added while the methods were being built.
        resxFile.WriteResx()


        Return generateSuccess

    End Function

    ''' <summary>
    ''' For an Int parameter named Foo, this produces roughly: Public Function
    ''' GetFoo(appSettingsMngr As AppSettingsManager) As Integer. The body throws if the manager is
    ''' Nothing, returns -1 if the parameter does not exist, reads it into tmp, returns -1 if tmp is
    ''' Nothing or not numeric, and otherwise returns CType(tmp, Integer).
    ''' </summary>
    Private Function CreateGetFunction(sysParam As SystemParameter) As CodeMemberMethod

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))
        If String.IsNullOrWhiteSpace(sysParam.InternalFuncName) Then Throw New InvalidOperationException("Es wurde kein InternalFuncName angegeben.")

        Dim func As New CodeMemberMethod With {
            .Name = "Get" & sysParam.InternalFuncName
        }
        ' Clears the access bits and then sets Public. Final keeps the generator from emitting
        ' Overridable.
        func.Attributes = (func.Attributes And Not MemberAttributes.AccessMask) Or MemberAttributes.Public Or MemberAttributes.Final
        func.ReturnType = GetReturnType(sysParam)
        func.CustomAttributes.Add(New CodeAttributeDeclaration("Extension"))
        func.Comments.Add(CreateDocComment(sysParam, False))

        func.Parameters.Add(New CodeParameterDeclarationExpression(GetType(AppSettingsManager), ExtParamName))

        ' The order matters: the null guard must run before any member call on the manager, and
        ' the existence check must run before the value is read.
        func.Statements.Add(IsMissingParamStmnt)
        func.Statements.Add(GetIsNotExistsStmnt(sysParam, False))

        ' tmp is typed Object so the Nothing check and the type check can run before the cast.
        Dim declareTmpValueVar As New CodeVariableDeclarationStatement(New CodeTypeReference(GetType(Object)), "tmp", GetValueMet(sysParam))
        func.Statements.Add(declareTmpValueVar)

        func.Statements.Add(CheckValueStmnt(sysParam))

        ' Reached only after the checks in CheckValueStmnt have passed. The cast target is the
        ' same type as the method's return type.
        Dim returnVal As New CodeCastExpression(GetReturnType(sysParam),
                                                New CodeVariableReferenceExpression("tmp"))
        Dim returnTmpVar As New CodeMethodReturnStatement(returnVal)
        func.Statements.Add(returnTmpVar)

        Return func

    End Function

    ''' <summary>
    ''' Sets no ReturnType, so the generator emits a Sub. The value parameter gets the same type as
    ''' the matching getter returns.
    ''' </summary>
    Private Function CreateSetFunction(sysParam As SystemParameter) As CodeMemberMethod

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))
        If String.IsNullOrWhiteSpace(sysParam.InternalFuncName) Then Throw New InvalidOperationException("Es wurde kein InternalFuncName angegeben.")

        Dim func As New CodeMemberMethod With {
            .Name = "Set" & sysParam.InternalFuncName
        }
        func.Attributes = (func.Attributes And Not MemberAttributes.AccessMask) Or MemberAttributes.Public Or MemberAttributes.Final
        func.CustomAttributes.Add(New CodeAttributeDeclaration("Extension"))
        func.Comments.Add(CreateDocComment(sysParam, True))

        func.Parameters.Add(New CodeParameterDeclarationExpression(GetType(AppSettingsManager), ExtParamName))
        func.Parameters.Add(New CodeParameterDeclarationExpression(GetReturnType(sysParam), "value"))

        func.Statements.Add(IsMissingParamStmnt)
        ' Passing True makes a missing parameter produce a bare Return, which is valid in a Sub.
        func.Statements.Add(GetIsNotExistsStmnt(sysParam, True))

        Dim setValueMet As New CodeMethodReferenceExpression(New CodeVariableReferenceExpression(ExtParamName), "SetSysParamValue")
        ' The value is passed on unchecked. Only the getter checks the type.
        func.Statements.Add(New CodeMethodInvokeExpression(setValueMet, New CodePrimitiveExpression(sysParam.InternalCode), New CodeVariableReferenceExpression("value")))


        Return func

    End Function

    ''' <summary>
    ''' Builds the statement If appSettingsMngr Is Nothing Then Throw New
    ''' ArgumentNullException("appSettingsMngr"). Each call returns a new statement object.
    ''' </summary>
    Private Function IsMissingParamStmnt() As CodeConditionStatement

        Dim condExpr As New CodeBinaryOperatorExpression(
            left:=New CodeVariableReferenceExpression(ExtParamName),
            op:=CodeBinaryOperatorType.IdentityEquality,
            right:=New CodePrimitiveExpression(Nothing))

        Dim trueStmnt As New CodeThrowExceptionStatement(New CodeObjectCreateExpression(GetType(ArgumentNullException), New CodePrimitiveExpression(ExtParamName)))

        Return New CodeConditionStatement(condExpr, trueStmnt)

    End Function

    ''' <summary>
    ''' Gibt für einen Expression-Ausdruck die entsprechenden Code-Zeilen zurück.
    ''' </summary>
    ''' <param name="expr">Der Expression-Ausdruck.</param>
    ''' <returns></returns>
    Private Function CodeToString(expr As CodeExpression) As String

        ' Renders a single expression to VB text using default generator options.
        Dim provider = New Microsoft.VisualBasic.VBCodeProvider

        Using writer As TextWriter = New StringWriter
            provider.GenerateCodeFromExpression(expr, writer, New CodeGeneratorOptions)
            Return writer.ToString
        End Using

    End Function

    ''' <summary>
    ''' Gibt die Standard-Code-Generierungsoptionen zurück.
    ''' </summary>
    ''' <returns></returns>
    Private Function GetGeneratorOptions() As CodeGeneratorOptions

        ' VerbatimOrder keeps members in the order they were added, so the region start and end
        ' directives stay around their group. Members are written without blank lines between them
        ' and are indented with tabs.
        Return New CodeGeneratorOptions With {.VerbatimOrder = True, .BlankLinesBetweenMembers = False, .IndentString = vbTab}

    End Function

    ''' <summary>
    ''' Erstellt den Doc-Comment für eine Get- oder Set-Function
    ''' für den angegebenen Sys-Param.
    ''' </summary>
    ''' <param name="sysParam">Der Sys-Parameter.</param>
    ''' <returns>Der Kommentar.</returns>
    Private Function CreateDocComment(sysParam As SystemParameter, forSetFunc As Boolean) As CodeCommentStatement

        ' Builds the XML doc text. The True flag on the CodeCommentStatement makes the generator
        ' prefix each line with '''. HtmlEncode escapes characters such as <, > and &, so free
        ' text cannot break the XML.
        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim sb As New StringBuilder

        sb.AppendLine("<summary>")
        ' Only CRLF pairs become <br/> followed by a line break, and a lone LF is left as it is.
        ' AppendFormat adds no newline, so the module line continues right after <br/>.
        sb.AppendFormat("{0} - {1}", sysParam.InternalCode.ToString, HttpUtility.HtmlEncode(sysParam.DisplayText).Replace(vbCrLf, "<br/>" & vbCrLf))
        If sysParam.Module IsNot Nothing Then
            sb.AppendLine("<br/>")
            sb.AppendFormat("Modul: {0}", sysParam.Module.FullName)
        End If

        sb.AppendLine()
        sb.AppendLine("</summary>")
        ' The manager parameter's tag is emitted with no text.
        sb.Append("<param name=""" & ExtParamName & """></param>")

        If Not forSetFunc Then
            sb.AppendLine()
            sb.Append("<returns>")
            sb.AppendFormat("Gibt den Wert des Sys-Parameters {0} zurück", sysParam.InternalCode)
            sb.Append("</returns>")
        Else
            sb.AppendLine()
            sb.AppendFormat("<param name=""value"">{0}</param>", $"Wert der für den Sys-Parameter {sysParam.InternalCode} gespeichert werden soll.")
        End If


        ' A remarks block is added only when Desc is not blank, and it uses the same encoding and
        ' line-break handling as the summary.
        If Not String.IsNullOrWhiteSpace(sysParam.Desc) Then
            sb.AppendLine()
            sb.AppendLine("<remarks>")
            sb.AppendLine(HttpUtility.HtmlEncode(sysParam.Desc).Replace(vbCrLf, "<br/>" & vbCrLf))
            sb.Append("</remarks>")
        End If

        Return New CodeCommentStatement(sb.ToString, True)

    End Function

    ''' <summary>
    ''' Builds the statement If tmp Is Nothing Or &lt;type check&gt; Then Return &lt;default&gt;.
    ''' The type check is combined with BooleanOr.
    ''' </summary>
    Private Function CheckValueStmnt(sysParam As SystemParameter) As CodeConditionStatement

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim valueMet = New CodeVariableReferenceExpression("tmp")

        Dim mainCond As New CodeBinaryOperatorExpression(valueMet, CodeBinaryOperatorType.IdentityEquality, New CodePrimitiveExpression(Nothing))
        Dim typeCond As CodeBinaryOperatorExpression = Nothing

        ' Int, Dec and Color values are checked with IsNumeric, and the four date kinds with
        ' IsDate. Bool and every other kind get no type check, so for them only tmp Is Nothing
        ' leads to the default value.
        Select Case sysParam.ValueType
            Case SystemParameter.ValueTypes.Int, SystemParameter.ValueTypes.Dec, SystemParameter.ValueTypes.Color
                'Wenn das Lesen fehl schlägt, entweder keinen Wert oder der Default-Fehlerwert
                Dim isNumericMet As New CodeMethodReferenceExpression(Nothing, "IsNumeric")
                Dim isNumericExpr As New CodeMethodInvokeExpression(isNumericMet, valueMet)

                typeCond = New CodeBinaryOperatorExpression(isNumericExpr, CodeBinaryOperatorType.ValueEquality, New CodePrimitiveExpression(False))

            Case SystemParameter.ValueTypes.Datum, SystemParameter.ValueTypes.DateTime, SystemParameter.ValueTypes.MonthYear, SystemParameter.ValueTypes.FullDate

                'Wenn das Lesen fehl schlägt, entweder keinen Wert oder der Default-Fehlerwert
                Dim isDateMet As New CodeMethodReferenceExpression(Nothing, "IsDate")
                Dim isDateExpr As New CodeMethodInvokeExpression(isDateMet, valueMet)

                typeCond = New CodeBinaryOperatorExpression(isDateExpr, CodeBinaryOperatorType.ValueEquality, New CodePrimitiveExpression(False))

        End Select

        Dim expr As CodeBinaryOperatorExpression
        If typeCond IsNot Nothing Then
            expr = New CodeBinaryOperatorExpression(mainCond, CodeBinaryOperatorType.BooleanOr, typeCond)
        Else
            expr = mainCond
        End If

        ' The default returned here matches the one in the existence check, so a failed read and a
        ' missing parameter give the same result.
        Return New CodeConditionStatement(expr, GetReturnStatement(sysParam))

    End Function

    Private Function GetValueMet(sysParam As SystemParameter) As CodeMethodInvokeExpression

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        ' Emits appSettingsMngr.GetSysParamValue(<InternalCode>) with the code as a literal.
        Dim readMet = New CodeMethodReferenceExpression(New CodeVariableReferenceExpression(ExtParamName), "GetSysParamValue")
        Return New CodeMethodInvokeExpression(readMet, New CodePrimitiveExpression(sysParam.InternalCode))

    End Function

    Private Function GetIsExistsMet(sysParam As SystemParameter) As CodeMethodInvokeExpression

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim existsMet = New CodeMethodReferenceExpression(New CodeVariableReferenceExpression(ExtParamName), "IsExistsSysParam")
        ' Building the second argument also updates the resx file as a side effect, through
        ' GetNotFoundTextRef.
        Return New CodeMethodInvokeExpression(existsMet, New CodePrimitiveExpression(sysParam.InternalCode), GetNotFoundTextRef(sysParam))

    End Function

    Private Function GetIsNotExistsStmnt(sysParam As SystemParameter, emptyReturn As Boolean) As CodeConditionStatement
        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim existsCond As New CodeBinaryOperatorExpression(GetIsExistsMet(sysParam), CodeBinaryOperatorType.ValueEquality, New CodePrimitiveExpression(False))

        Dim existsStmnt As CodeConditionStatement
        ' emptyReturn selects a bare Return for the setter and a typed default value for the
        ' getter.
        If emptyReturn Then
            existsStmnt = New CodeConditionStatement(existsCond,
                                                     New CodeMethodReturnStatement)
        Else
            existsStmnt = New CodeConditionStatement(existsCond,
                                                     GetReturnStatement(sysParam))
        End If

        Return existsStmnt
    End Function

    Private Function GetReturnStatement(sysParam As SystemParameter) As CodeMethodReturnStatement

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim returnStmnt As CodeMethodReturnStatement
        ' These defaults must match the types chosen in GetReturnType. Int and Color give -1, Dec
        ' gives -1 written as an integer literal in a Single function, dates give Date.MinValue,
        ' Bool gives False, and all other kinds give Nothing.
        Select Case sysParam.ValueType
            Case SystemParameter.ValueTypes.Int, SystemParameter.ValueTypes.Color
                returnStmnt = New CodeMethodReturnStatement(New CodePrimitiveExpression(-1))
            Case SystemParameter.ValueTypes.Dec
                returnStmnt = New CodeMethodReturnStatement(New CodePrimitiveExpression(-1))
            Case SystemParameter.ValueTypes.Datum, SystemParameter.ValueTypes.DateTime, SystemParameter.ValueTypes.MonthYear, SystemParameter.ValueTypes.FullDate
                returnStmnt = New CodeMethodReturnStatement(New CodePrimitiveExpression(Date.MinValue))

            Case SystemParameter.ValueTypes.Bool
                returnStmnt = New CodeMethodReturnStatement(New CodePrimitiveExpression(False))

            Case Else
                returnStmnt = New CodeMethodReturnStatement(New CodePrimitiveExpression(Nothing))

        End Select

        Return returnStmnt

    End Function

    Private Function GetReturnType(sysParam As SystemParameter) As CodeTypeReference

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim typeRef As CodeTypeReference
        ' Color maps to Integer and Dec maps to Single. Every kind not listed here becomes String,
        ' which matches the Nothing default in GetReturnStatement.
        Select Case sysParam.ValueType
            Case SystemParameter.ValueTypes.Int, SystemParameter.ValueTypes.Color
                typeRef = New CodeTypeReference(GetType(Integer))
            Case SystemParameter.ValueTypes.Dec
                typeRef = New CodeTypeReference(GetType(Single))
            Case SystemParameter.ValueTypes.Datum, SystemParameter.ValueTypes.DateTime, SystemParameter.ValueTypes.MonthYear, SystemParameter.ValueTypes.FullDate
                typeRef = New CodeTypeReference(GetType(Date))

            Case SystemParameter.ValueTypes.Bool
                typeRef = New CodeTypeReference(GetType(Boolean))

            Case Else
                typeRef = New CodeTypeReference(GetType(String))

        End Select

        Return typeRef

    End Function

    ''' <summary>
    ''' Gibt einen Verweis auf die Resx-Eigenschaft zurück, über welche die Notfound-Message-String-Resource ausgelesen werden kann.
    ''' </summary>
    ''' <param name="sysParam">Der Sys-Parameter.</param>
    ''' <returns></returns>
    Private Function GetNotFoundTextRef(sysParam As SystemParameter) As CodePropertyReferenceExpression

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        ' The resx entry is written before its key is referenced. Both the getter and the setter
        ' reach this point, so it runs twice for each parameter.
        UpdateResxFile(sysParam)

        Dim key = GetResxKey(sysParam)

        ' Emits AppSettingsStrings.<key>, a property reference by type name that the generated
        ' project must resolve.
        Return New CodePropertyReferenceExpression(New CodeTypeReferenceExpression("AppSettingsStrings"), key)

    End Function

    Private Function GetResxKey(sysParam As SystemParameter) As String

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        ' The code is zero-padded to at least three digits: 7 gives SysParam007NotFound, while
        ' 1234 gives SysParam1234NotFound without truncation.
        Return $"SysParam{sysParam.InternalCode.ToString("000")}NotFound"

    End Function

    ''' <summary>
    ''' Gibt den Text zurück, welcher in der Resx-Datei als Eigenschaftswert
    ''' gesetzt wird.
    ''' </summary>
    ''' <param name="sysParam">Der Sys-Parameter für den zu Resx-File.</param>
    ''' <returns></returns>
    Private Function GetNotFoundText(sysParam As SystemParameter) As String

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        ' Fills the template from this tool's own AppSettingsStrings resource, with the code as
        ' {0} and the display text as {1}.
        Return String.Format(AppSettingsStrings.SysParamNotFoundBase, sysParam.InternalCode, sysParam.DisplayText)

    End Function

    Private Function UpdateResxFile(sysParam As SystemParameter) As Boolean

        If sysParam Is Nothing Then Throw New ArgumentNullException(NameOf(sysParam))

        Dim key = GetResxKey(sysParam)
        ' A result of Nothing is treated as meaning the key is not yet present.
        Dim newNode = resxFile(key)

        If newNode IsNot Nothing Then
            ' Removing an existing node first means the repeated calls from Get and Set leave one
            ' entry per key, holding the latest text.
            resxFile.Remove(newNode)
        End If

        newNode = New Resources.ResXDataNode(key, GetNotFoundText(sysParam))
        resxFile.Add(newNode)

        ' Always returns True, and none of the shown callers use the result.
        Return True

    End Function

End Module
