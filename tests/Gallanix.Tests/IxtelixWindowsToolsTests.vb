Imports Ixtelix.Windows.Tools
Imports Xunit

Public Class IxtelixWindowsToolsTests

    <Fact>
    Public Sub RtfText_RoundTripKeepsTheText()
        ' The text holds braces, a backslash, an umlaut, a line break, a tab and the euro sign,
        ' all of which RTF must escape or encode, so the round trip checks each of them.
        Dim text As String = "Grüße {50%} C:\Daten" & vbCrLf & "Zeile 2" & vbTab & "€"
        Dim rtf As String = text.ToRtfText()
        Assert.True(rtf.IsRtfText())
        Assert.False(text.IsRtfText())
        Assert.Equal(text, rtf.RtfToPlainText())
        ' RTF bleibt RTF; Text ohne RTF kommt unverändert zurück.
        Assert.Equal(rtf, rtf.ToRtfText())
        Assert.Equal(text, text.RtfToPlainText())
    End Sub

    <Fact>
    Public Sub RtfToPlainText_SkipsTablesAndDecodesCharacters()
        Dim rtf As String = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil Segoe UI;}}{\colortbl;\red0\green0\blue0;}" &
                            "{\*\generator Riched20;}\f0\fs20 M\'fcll\b  Abfuhr\b0\par \uc1\u8364? 12\par}"
        Assert.Equal("Müll Abfuhr" & vbCrLf & "€ 12", rtf.RtfToPlainText())
    End Sub

    <Fact>
    Public Sub AppendRtfText_AddsAParagraphInPlace()
        ' AppendRtfText changes the variable itself, starting here from an empty string. Each
        ' appended part becomes its own paragraph, which shows up as the line break in the plain
        ' text.
        Dim rtf As String = ""
        rtf.AppendRtfText("Kopf")
        rtf.AppendRtfText("{\rtf1\ansi Fuss}")
        Assert.True(rtf.IsRtfText())
        Assert.Equal("Kopf" & vbCrLf & "Fuss", rtf.RtfToPlainText())
    End Sub

End Class
