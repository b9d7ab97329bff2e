Imports System.Text

Public Class CmdArgsAnalyzer
    ''' <summary>
    ''' Positional arguments are stored as NoArgName plus a running number starting at 1, e.g.
    ''' NoArgName1, NoArgName2.
    ''' </summary>
    Public Shared ReadOnly NoArgName As String = "NoArgName"
    Private ReadOnly argKeyWords As String()
    ''' <summary>
    ''' Stays Nothing until AnalyzeArgs has run with at least one argument.
    ''' </summary>
    Private _InvalidArgs As String()
    Private ReadOnly invalidArgList As List(Of String)
    Private _ArgValues As Dictionary(Of String, Object)

    Public Sub New(ByVal ParamArray argKeyWords As String())
        MyBase.New()
        Me.argKeyWords = argKeyWords
        invalidArgList = New List(Of String)
        _ArgValues = New Dictionary(Of String, Object)
    End Sub

    Public ReadOnly Property ArgValues() As Dictionary(Of String, Object)
        Get
            Return _ArgValues
        End Get
    End Property

    Public ReadOnly Property InvalidArgs() As String()
        Get
            Return _InvalidArgs
        End Get
    End Property

    Public ReadOnly Property HasInvalidArgs As Boolean
        Get
            If Me._InvalidArgs IsNot Nothing Then
                Return _InvalidArgs.Length > 0
            Else
                Return False
            End If

        End Get
    End Property

    Public Sub AnalyzeArgs(ByVal args As String())
        ' Each call starts from empty results, so a second analysis does not mix in values from
        ' the first.
        ArgValues.Clear()
        invalidArgList.Clear()
        _InvalidArgs = Nothing

        If args IsNot Nothing AndAlso args.Count <> 0 Then
            Dim iNoKeyWordCtr As Integer
            For Each arg As String In args
                Dim strKeyWord As String = ""
                Dim strArgValue As Object = Nothing
                Dim blnFound As Boolean = FindKeyWord(arg, strKeyWord, strArgValue)
                If blnFound Then
                    If strKeyWord = NoArgName Then
                        'Wenn kein Argumentwort vorhanden ist, wird NoArgName verwendet
                        ' als Argument wird NoArgName und eine laufende Nummer verwendet
                        iNoKeyWordCtr += 1
                        ' Example: args "a -v b" give NoArgName1 = "a" and NoArgName2 = "b";
                        ' keyword arguments do not advance the counter.
                        ArgValues.Add(strKeyWord & iNoKeyWordCtr.ToString, strArgValue)
                    Else
                        ' The key keeps the spelling from the command line. A repeated spelling
                        ' replaces the earlier value, while "-X" and "-x" are both
                        ' stored and case-insensitive lookups match only one of them.
                        ArgValues(strKeyWord) = strArgValue
                    End If
                End If
            Next
            ' Only reassigned when at least one argument was passed; with Nothing or an empty
            ' array it stays Nothing.
            _InvalidArgs = invalidArgList.ToArray
        End If
    End Sub

    Public Function GetArgsLogText() As String
        Dim sbOut As New StringBuilder
        sbOut.AppendLine("Folgende Argumente wurden verwendet:")
        sbOut.Append(StrDup(80, "-"c))
        If Me.ArgValues.Count > 0 Then
            For Each kvp As KeyValuePair(Of String, Object) In Me.ArgValues
                sbOut.AppendLine()
                ' Keys shorter than 30 characters are padded with dots to 30, e.g. "out" plus 27
                ' dots; longer keys are written unpadded.
                If kvp.Key.Length < 30 Then
                    sbOut.Append(kvp.Key & StrDup(30 - kvp.Key.Length, "."))
                Else
                    sbOut.Append(kvp.Key)
                End If

                sbOut.Append(": ")
                ' Flags without a value show as True.
                sbOut.Append(kvp.Value)
            Next
        Else
            sbOut.AppendLine()
            sbOut.Append("Es wurden keine Argumente angegeben.")
        End If
        sbOut.AppendLine()
        sbOut.Append(StrDup(80, "-"c))
        Return sbOut.ToString
    End Function

    Public Function GetInvalidArgsLogText() As String
        ' Returns Nothing rather than an empty block when no invalid argument was recorded.
        If Not Me.HasInvalidArgs Then Return Nothing
        Dim sbOut As New StringBuilder
        sbOut.AppendLine("Folgende Argumente sind ungültig:")
        sbOut.Append(StrDup(80, "-"c))
        For Each strAp As String In Me.InvalidArgs
            sbOut.AppendLine()
            sbOut.Append(strAp)
        Next
        sbOut.AppendLine()
        sbOut.Append(StrDup(80, "-"c))
        Return sbOut.ToString
    End Function

    ''' <summary>
    ''' Ruft den Wert eines bestimmten Arguments ab.
    ''' </summary>
    ''' <typeparam name="T">Zu verwendender Datentyp.</typeparam>
    ''' <param name="argNames">Die zu durchsuchenden Argumente.</param>
    ''' <returns>Der Wert des ersten gefundenene Arguments, falls eines gefunden wird. Andernfalls wird die Default-Berechnung des Typs zurückgegeben.</returns>
    Protected Function GetArgValue(Of T)(ByVal ParamArray argNames As String()) As T
        If argNames Is Nothing Then Return Nothing
        If argNames.Length = 0 Then Return Nothing
        For Each it As String In argNames
            ' Names are tried in the given order and the first present one wins; a single String
            ' argument binds to the single-name overload.
            If HasArgValue(it) Then Return GetArgValue(Of T)(it)
        Next
        'Fall im Argument invalide Daten angegeben werden, soll eine Default-Rückgabewert
        ' bereitgestellt werden
        Return Nothing
    End Function

    ''' <summary>
    ''' Ruft den Wert eines bestimmten Arguments ab.
    ''' </summary>
    ''' <typeparam name="T">Zu verwendender Datentyp.</typeparam>
    ''' <param name="argName">Der Name des zu durchsuchenden Arguments.</param>
    ''' <returns>Der Wert des Arguments, falls dieses gefunden wird. Andernfalls wird die Default-Berechnung des Typs zurückgegeben.</returns>
    Protected Function GetArgValue(Of T)(ByVal argName As String) As T
        If String.IsNullOrWhiteSpace(argName) Then Return Nothing
        Dim kvp As KeyValuePair(Of String, Object) = Me.ArgValues.Where(Function(itm) String.Equals(itm.Key, argName, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
        ' A missing name yields the default KeyValuePair, whose Value is Nothing. Stored values
        ' are strings, or Boolean True for bare flags.
        If kvp.Value IsNot Nothing Then Return CType(kvp.Value, T)
        Return Nothing
    End Function

    ''' <summary>
    ''' Ruft den Wert eines bestimmten Enum-Arguments ab.
    ''' </summary>
    ''' <typeparam name="T">Zu verwendender Enum-Typ.</typeparam>
    ''' <param name="argNames">Die zu durchsuchenden Argumente.</param>
    ''' <returns>Der Wert des ersten gefundenene Arguments, falls eines gefunden wird. Andernfalls wird die Default-Berechnung des Typs zurückgegeben.</returns>
    Protected Function GetArgEnumValue(Of T As Structure)(ByVal ParamArray argNames As String()) As T
        If argNames Is Nothing Then Return Nothing
        If argNames.Length = 0 Then Return Nothing
        For Each it As String In argNames
            If HasArgValue(it) Then Return GetArgEnumValue(Of T)(it)
        Next
        'Für Argumente, die von Shell aus mit invaliden Daten aufgerufen wurden, 
        '  soll ein default-Wert zurückgegeben werden
        Return Nothing
    End Function

    ''' <summary>
    ''' Prüft, ob ein Argument mit einem bestimmten Namen vorhanden ist.
    ''' </summary>
    ''' <param name="argName">Name des gewünschten Arguments.</param>
    ''' <returns>Ist True, wenn das Argument im Argumentliste vorhanden ist.</returns>
    Protected Function HasArgValue(argName As String) As Boolean
        If String.IsNullOrWhiteSpace(argName) Then Return False
        Return Me.ArgValues.Any(Function(itm) String.Equals(itm.Key, argName, StringComparison.CurrentCultureIgnoreCase))
    End Function

    ''' <summary>
    ''' Ruft den Wert eines bestimmten Enum-Arguments ab
    ''' </summary>
    ''' <typeparam name="T">Zu verwendender Enum-Typ.</typeparam>
    ''' <param name="argName">Der Name des zu durchsuchenden Arguments.</param>
    ''' <returns>Der Wert des Arguments, falls dieses gefunden wird. Andernfalls wird die Default-Berechnung des Typs zurückgegeben.</returns>
    Protected Function GetArgEnumValue(Of T As Structure)(ByVal argName As String) As T
        If String.IsNullOrWhiteSpace(argName) Then Return Nothing
        Dim kvp As KeyValuePair(Of String, Object) = Me.ArgValues.Where(Function(itm) String.Equals(itm.Key, argName, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
        If kvp.Value IsNot Nothing Then
            Dim enmRet As T = Nothing
            ' Bare flags store Boolean True, so the text parsed here is "True". TryParse also
            ' accepts numeric text.
            If [Enum].TryParse(CStr(kvp.Value), enmRet) Then
                Return enmRet
            Else
                'Wenn invalide Argumente mit Alisas angegeben wurden, sollen immer 
                ' default-Werte zurückgegeben werden 
                Return Nothing
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Findet das x-te Argument, dass nicht mit einem Identifier angegeben wurde.
    ''' </summary>
    ''' <typeparam name="T">Zu verwendender Datentyp.</typeparam>
    ''' <param name="argNbr">Reihenfolge des gewünschten Arguments.</param>
    ''' <returns>Der Wert des Arguments, falls dieses gefunden wird. Andernfalls wird die Default-Berechnung des Typs zurückgegeben.</returns>
    Protected Function GetArgValue(Of T)(ByVal argNbr As Integer) As T
        ' Positional numbering starts at 1, matching the counter in AnalyzeArgs.
        If argNbr <= 0 Then Return Nothing

        'Ein Argument ohne Argumentwort muss NoArgName und eine laufende Nummer verwendet
        Dim strArgName As String = CmdArgsAnalyzer.NoArgName & argNbr.ToString
        Dim kvp As KeyValuePair(Of String, Object) = Me.ArgValues.Where(Function(itm) String.Equals(itm.Key, strArgName, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault
        ' Checks Key rather than Value because the default pair returned for a missing name has a
        ' Nothing key.
        If kvp.Key IsNot Nothing Then
            Return CType(kvp.Value, T)
        End If
        Return Nothing
    End Function

    Private Function FindKeyWord(ByVal argStr As String, ByRef keyWord As String, ByRef value As Object) As Boolean
        ' Blank arguments are dropped without being recorded as invalid.
        If String.IsNullOrWhiteSpace(argStr) Then Return False
        ' Any argument starting with - or /, including a negative number such as -5, is treated as
        ' a keyword rather than a positional value.
        If argStr.StartsWith("-", StringComparison.OrdinalIgnoreCase) Or argStr.StartsWith("/", StringComparison.OrdinalIgnoreCase) Then
            Dim strKeyWord As String
            Dim objValue As Object = Nothing
            ' The search starts after the prefix and only the first colon splits: "-path:C:\tmp"
            ' gives keyword "path" and value "C:\tmp"; "-k:" gives an empty string value.
            Dim i As Integer = argStr.IndexOf(":", 1, StringComparison.InvariantCultureIgnoreCase)
            If i > -1 Then
                'Eine Argument kann ein oder mehrere Argumentwort(e) enthalten. 
                ' Das erste Argument wird als strKeyWord eingetragen
                'Die Argumentnamen Argumentwerte sind durch einen Doppelpunkt (:) getrennt
                ' und beginnen mit einem Minus (-) oder Slash (/).
                strKeyWord = argStr.Substring(1, i - 1)
                objValue = argStr.Substring(i + 1)
            Else
                ' Without a colon the argument is a flag with value True.
                strKeyWord = argStr.Substring(1)
                objValue = True
            End If

            'Prüfen, ob ein gültiges Argument gefunden wurde
            If String.IsNullOrWhiteSpace(argKeyWords.Where(Function(itm) String.Equals(itm, strKeyWord, StringComparison.CurrentCultureIgnoreCase)).FirstOrDefault) Then
                'Gefundene ungültige Argumente eintragen
                invalidArgList.Add(strKeyWord)
                Return False
            Else
                keyWord = strKeyWord
                value = objValue
                Return True
            End If
        Else
            'Wird kein Argumentwort angegeben, wird eine Konstante als Wert eingetragen
            ' und als Argument NoArgName
            keyWord = CmdArgsAnalyzer.NoArgName
            value = argStr
            Return True
        End If
    End Function
End Class
