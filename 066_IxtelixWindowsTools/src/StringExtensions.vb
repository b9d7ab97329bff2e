Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Windows

''' <summary>
''' Umwandlungen zwischen Text und RTF (Rich Text Format), wie sie die Texte der Belege brauchen.
''' </summary>
Public Module StringExtensions

    ''' <summary>
    ''' The setter stores the caller's object as is. Only reads are copied.
    ''' </summary>
    Private _defaultFontSettings As FontInfo

    ''' <summary>
    ''' Die Schrift, die RtfSetFormat ohne eigene Angabe verwendet. Get gibt eine Kopie zurück, so
    ''' dass der Aufrufer sie ändern kann, ohne die Vorgabe zu ändern.
    ''' </summary>
    Public Property DefaultFontSettings As FontInfo
        Get
            If _defaultFontSettings Is Nothing Then Return Nothing
            ' The copy is made by a round trip through XML, so each read creates a new FontInfo.
            Return FontInfoConverter.GetFontInfoFromXmlString(FontInfoConverter.ConvertToXmlString(_defaultFontSettings))
        End Get
        Set(value As FontInfo)
            _defaultFontSettings = value
        End Set
    End Property

    ''' <summary>
    ''' True, wenn der Text ein RTF-Dokument ist.
    ''' </summary>
    <Extension()>
    Public Function IsRtfText(text As String) As Boolean
        ' Leading whitespace is ignored. Nothing gives False.
        Return text IsNot Nothing AndAlso text.TrimStart().StartsWith("{\rtf", StringComparison.Ordinal)
    End Function

    ''' <summary>
    ''' Macht aus einem Text ein RTF-Dokument ohne Formatierung; RTF bleibt wie es ist.
    ''' </summary>
    <Extension()>
    Public Function ToRtfText(text As String) As String
        If text Is Nothing Then text = ""
        If text.IsRtfText() Then Return text
        ' Escaping keeps \, { and } literal and turns line breaks into \par. Example: a{b becomes
        ' {\rtf1\ansi\deff0 a\{b}.
        Return "{\rtf1\ansi\deff0 " & EscapeRtf(text) & "}"
    End Function

    ''' <summary>
    ''' Hängt den Text (RTF oder nicht) als neuen Absatz an das RTF-Dokument an.
    ''' </summary>
    <Extension()>
    Public Sub AppendRtfText(ByRef rtfText As String, text As String)
        ' An empty text leaves rtfText unchanged.
        If String.IsNullOrEmpty(text) Then Return
        If String.IsNullOrWhiteSpace(rtfText) Then
            rtfText = text.ToRtfText()
            Return
        End If
        ' Wraps plain text first, so rtfText surely ends with the outer closing brace.
        rtfText = rtfText.ToRtfText()
        ' The appended text loses any RTF formatting it had.
        Dim body As String = "\par " & EscapeRtf(text.RtfToPlainText())
        ' The text goes in before the last brace, inside the outer group. Example:
        ' {\rtf1\ansi\deff0 A} with B gives {\rtf1\ansi\deff0 A\par B}.
        rtfText = rtfText.Substring(0, rtfText.LastIndexOf("}"c)) & body & "}"
    End Sub

    ''' <summary>
    ''' Der reine Text eines RTF-Dokuments: Absätze werden Zeilenumbrüche, Steuerwörter, Schrift-,
    ''' Farb- und Stiltabellen fallen weg. Ein Text, der kein RTF ist, bleibt wie er ist.
    ''' </summary>
    <Extension()>
    Public Function RtfToPlainText(text As String) As String
        If Not text.IsRtfText() Then Return text

        Dim sb As New StringBuilder()
        ' Each { saves the skip state and the matching } restores it, so a skipped destination
        ' ends with its group.
        Dim skipStack As New Stack(Of Boolean)
        Dim skip As Boolean = False
        Dim ucSkip As Integer = 1
        Dim pendingSkip As Integer = 0
        ' Code page 1252 decodes \'hh until \ansicpg names another one.
        Dim enc As Encoding = Encoding.GetEncoding(1252)
        Dim i As Integer = 0

        While i < text.Length
            Dim c As Char = text(i)
            Select Case c
                Case "{"c
                    skipStack.Push(skip)
                    i += 1
                Case "}"c
                    ' A } with nothing on the stack resets skip to False.
                    skip = If(skipStack.Count > 0, skipStack.Pop(), False)
                    i += 1
                Case "\"c
                    i += 1
                    ' A backslash at the very end ends parsing.
                    If i >= text.Length Then Exit While
                    Dim n As Char = text(i)
                    If Char.IsLetter(n) Then
                        ' Steuerwort mit optionalem Zahlparameter und einem schliessenden Leerzeichen.
                        Dim start As Integer = i
                        While i < text.Length AndAlso Char.IsLetter(text(i))
                            i += 1
                        End While
                        Dim word As String = text.Substring(start, i - start)
                        Dim numStart As Integer = i
                        If i < text.Length AndAlso text(i) = "-"c Then i += 1
                        While i < text.Length AndAlso Char.IsDigit(text(i))
                            i += 1
                        End While
                        Dim param As Integer? = Nothing
                        ' param stays Nothing when no digits follow the word.
                        If i > numStart Then param = Integer.Parse(text.Substring(numStart, i - numStart), CultureInfo.InvariantCulture)
                        ' A single space after a control word only ends the word and is not text.
                        If i < text.Length AndAlso text(i) = " "c Then i += 1

                        Select Case word
                            ' These destinations are hidden until their group closes. For example,
                            ' font names in fonttbl never reach the output.
                            Case "fonttbl", "colortbl", "stylesheet", "info", "pict", "listtable", "listoverridetable", "rsidtbl", "generator", "header", "footer", "xmlnstbl", "themedata", "latentstyles"
                                skip = True
                            Case "ansicpg"
                                If param.HasValue Then enc = Encoding.GetEncoding(param.Value)
                            Case "uc"
                                If param.HasValue Then ucSkip = param.Value
                            Case "u"
                                If param.HasValue AndAlso Not skip Then
                                    sb.Append(ChrW(If(param.Value < 0, param.Value + 65536, param.Value)))
                                End If
                                pendingSkip = ucSkip
                            Case "par", "line"
                                If Not skip Then sb.Append(vbCrLf)
                            Case "tab"
                                If Not skip Then sb.Append(vbTab)
                        End Select
                    ElseIf n = "'"c AndAlso i + 2 < text.Length Then
                        Dim b As Byte = Byte.Parse(text.Substring(i + 1, 2), NumberStyles.HexNumber)
                        i += 3
                        If pendingSkip > 0 Then
                            pendingSkip -= 1
                        ElseIf Not skip Then
                            sb.Append(enc.GetString(New Byte() {b}))
                        End If
                    Else
                        i += 1
                        Select Case n
                            Case "*"c
                                ' \* marks an optional destination. All of them are skipped here.
                                skip = True
                            Case "\"c, "{"c, "}"c
                                If Not skip Then sb.Append(n)
                            Case "~"c
                                ' \~ is a non-breaking space (160). \_ comes out as a plain
                                ' hyphen.
                                If Not skip Then sb.Append(ChrW(160))
                            Case "_"c
                                If Not skip Then sb.Append("-"c)
                            Case vbCr, vbLf
                                ' A backslash before a line break means a paragraph.
                                If Not skip Then sb.Append(vbCrLf)
                        End Select
                    End If
                Case vbCr, vbLf
                    ' Raw line breaks in RTF source are only formatting, not text.
                    i += 1
                Case Else
                    ' Plain characters also use up pending fallback characters.
                    If pendingSkip > 0 Then
                        pendingSkip -= 1
                    ElseIf Not skip Then
                        sb.Append(c)
                    End If
                    i += 1
            End Select
        End While

        ' Removes the line breaks a trailing \par leaves behind.
        Return sb.ToString().TrimEnd(ChrW(13), ChrW(10))
    End Function

    ''' <summary>
    ''' Gibt dem ganzen Text die Schrift (ohne Angabe: DefaultFontSettings): Schriftart, Grösse,
    ''' Fett, Kursiv und Farbe.
    ''' </summary>
    <Extension()>
    Public Function RtfSetFormat(text As String, Optional font As FontInfo = Nothing) As String
        ' DefaultFontSettings returns a copy, so the stored default is never changed here.
        If font Is Nothing Then font = DefaultFontSettings
        ' With no font and no default, the text is returned unchanged.
        If font Is Nothing OrElse text Is Nothing Then Return text

        ' Only the first name of a fallback list is used, so "Segoe UI, Arial" gives Segoe UI.
        Dim family As String = If(font.Family Is Nothing, "Segoe UI", font.Family.Source.Split(","c)(0).Trim())
        Dim color As Media.Color = If(font.BrushColor Is Nothing, Media.Colors.Black, font.BrushColor.Color)
        Dim sb As New StringBuilder("{\rtf1\ansi\deff0")
        sb.Append("{\fonttbl{\f0 ").Append(EscapeRtf(family)).Append(";}}")
        ' The colour table starts with an empty entry, index 0. The font colour is entry 1, which
        ' \cf1 selects.
        sb.AppendFormat(CultureInfo.InvariantCulture, "{{\colortbl;\red{0}\green{1}\blue{2};}}", color.R, color.G, color.B)
        sb.Append("\f0\cf1")
        ' \fs counts half points, so the size is doubled and rounded: 10.5 gives \fs21. A size of
        ' 0 or less writes no \fs.
        If font.Size > 0 Then sb.AppendFormat(CultureInfo.InvariantCulture, "\fs{0}", CInt(Math.Round(font.Size * 2)))
        ' SemiBold and anything heavier count as bold.
        If font.Weight.ToOpenTypeWeight() >= FontWeights.SemiBold.ToOpenTypeWeight() Then sb.Append("\b")
        ' Any style other than Normal, such as oblique, writes \i.
        If font.Style <> FontStyles.Normal Then sb.Append("\i")
        ' The text is reduced to plain text first, so its own RTF formatting is replaced by this
        ' font.
        sb.Append(" ").Append(EscapeRtf(text.RtfToPlainText())).Append("}")
        Return sb.ToString()
    End Function

    Private Function EscapeRtf(text As String) As String
        Dim sb As New StringBuilder()
        Dim i As Integer = 0
        While i < text.Length
            Dim c As Char = text(i)
            Select Case c
                Case "\"c, "{"c, "}"c
                    sb.Append("\"c).Append(c)
                Case vbCr
                    ' CRLF gives one \par. A lone CR or a lone LF also gives one.
                    If i + 1 < text.Length AndAlso text(i + 1) = vbLf Then i += 1
                    sb.Append("\par ")
                Case vbLf
                    sb.Append("\par ")
                Case vbTab
                    sb.Append("\tab ")
                Case Else
                    Dim code As Integer = Convert.ToInt32(c)
                    If code > 127 Then
                        ' RTF schreibt \u mit einer vorzeichenbehafteten 16-Bit-Zahl.
                        sb.Append("\u").Append(If(code > 32767, code - 65536, code).ToString(CultureInfo.InvariantCulture)).Append("?"c)
                    Else
                        sb.Append(c)
                    End If
            End Select
            i += 1
        End While
        Return sb.ToString()
    End Function

End Module
