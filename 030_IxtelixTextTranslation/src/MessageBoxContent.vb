Imports System.Windows.Forms

''' <summary>
''' Nummer und bis zu fünf Werte einer Meldung aus der Meldungsdatei.
''' </summary>
Public Class MessageParameters
    Public Property Number As Integer
    Public Property Wert1 As String
    Public Property Wert2 As String
    Public Property Wert3 As String
    Public Property Wert4 As String
    Public Property Wert5 As String
End Class

''' <summary>
''' Inhalt einer MessageBox: Text, Titel, Schaltflächen und Symbol.
''' </summary>
Public Structure MessageBoxProperties
    Public text As String
    Public caption As String
    Public buttons As MessageBoxButtons
    Public icon As MessageBoxIcon
End Structure

''' <summary>
''' Liest den Text einer Meldung (Datensatz Parameters.Number der Meldungsdatei msg_...txt) und setzt
''' die Werte für die Platzhalter {0} bis {4} ein.
''' </summary>
''' <remarks>Fehlt die Datei oder der Datensatz, ist der Text "Meldung Nr. n".</remarks>
Public Class MessageBoxContent

    Private _parameters As MessageParameters
    Private _properties As MessageBoxProperties
    Private _fileNameSuffix As String = GetLabelsMessages.FileNameSuffix

    Public Property FileNameSuffix() As String
        Get
            Return _fileNameSuffix
        End Get
        Set(value As String)
            _fileNameSuffix = value
        End Set
    End Property

    Public Property Parameters() As MessageParameters
        Get
            Return _parameters
        End Get
        Set(value As MessageParameters)
            _parameters = value
            _properties = CreateProperties(value)
        End Set
    End Property

    Public ReadOnly Property MessageBoxProperties() As MessageBoxProperties
        Get
            Return _properties
        End Get
    End Property

    Private Function CreateProperties(ByVal param As MessageParameters) As MessageBoxProperties
        Dim result As New MessageBoxProperties With {
            .caption = Application.ProductName,
            .buttons = MessageBoxButtons.OK,
            .icon = MessageBoxIcon.Information}
        If param Is Nothing Then
            result.text = ""
            Return result
        End If

        Dim langFile As New LanguageFile()
        If Not String.IsNullOrWhiteSpace(_fileNameSuffix) Then langFile.FileNameSuffix = _fileNameSuffix
        Dim line As TextLine = langFile.List.ItemByNumber(param.Number)
        Dim text As String = If(line Is Nothing OrElse line.Text.Length = 0, "Meldung Nr. " & param.Number.ToString(), line.Text)
        Dim values As String() = {param.Wert1, param.Wert2, param.Wert3, param.Wert4, param.Wert5}
        For i As Integer = 0 To values.Length - 1
            text = text.Replace("{" & i.ToString() & "}", If(values(i), ""))
        Next
        result.text = text
        Return result
    End Function

End Class
