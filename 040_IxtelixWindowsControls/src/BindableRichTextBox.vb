Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports Ixtelix.Windows.Tools

''' <summary>
''' RichTextBox, deren Inhalt als RTF-Text (RtfText) gebunden werden kann. Ein Text, der kein RTF
''' ist, wird als reiner Text übernommen.
''' </summary>
Public Class BindableRichTextBox
    Inherits RichTextBox

    ''' <summary>
    ''' Registered as two-way by default with LostFocus as the update trigger, so a binding writes
    ''' the RTF back to its source when the box loses focus rather than on every keystroke. Values
    ''' coming from the source go through OnRtfTextChanged.
    ''' </summary>
    Public Shared ReadOnly RtfTextProperty As DependencyProperty = DependencyProperty.Register(
        "RtfText", GetType(String), GetType(BindableRichTextBox),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnRtfTextChanged) With {.DefaultUpdateSourceTrigger = System.Windows.Data.UpdateSourceTrigger.LostFocus})

    ''' <summary>
    ''' Shared guard between OnRtfTextChanged and UpdateRtfText. While one of them is rebuilding the
    ''' document or the string, the other returns at once, so a document load does not rewrite
    ''' RtfText and writing RtfText does not reload the document.
    ''' </summary>
    Private _updating As Boolean

    Public Property RtfText As String
        Get
            Return CStr(GetValue(RtfTextProperty))
        End Get
        Set(value As String)
            SetValue(RtfTextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Das bearbeitete Dokument.
    ''' </summary>
    Public Property CustomDocument As FlowDocument
        Get
            Return Document
        End Get
        Set(value As FlowDocument)
            ' A null value is replaced by an empty document, so UpdateRtfText always has a
            ' Document to read.
            Document = If(value, New FlowDocument())
            UpdateRtfText()
        End Set
    End Property

    ''' <summary>
    ''' Builds a fresh FlowDocument from the string and swaps it in as a whole. Null or empty text
    ''' leaves the new document empty.
    ''' </summary>
    Private Shared Sub OnRtfTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim box As BindableRichTextBox = CType(d, BindableRichTextBox)
        If box._updating Then Return
        box._updating = True
        Dim doc As New FlowDocument()
        Dim text As String = CStr(e.NewValue)
        If Not String.IsNullOrEmpty(text) Then
            Dim range As New TextRange(doc.ContentStart, doc.ContentEnd)
            ' The text is passed through ToRtfText and encoded with Encoding.Default, the same
            ' encoding UpdateRtfText uses to decode the saved bytes.
            Using stream As New MemoryStream(Encoding.Default.GetBytes(text.ToRtfText()))
                range.Load(stream, DataFormats.Rtf)
            End Using
        End If
        ' Any TextChanged raised while the document is replaced finds _updating still True, so the
        ' incoming string is not overwritten by its own re-serialization.
        box.Document = doc
        box._updating = False
    End Sub

    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        MyBase.OnTextChanged(e)
        UpdateRtfText()
    End Sub

    ''' <summary>
    ''' Serializes the whole document, not the selection, as RTF into RtfText. Through the binding,
    ''' this reaches the source on LostFocus.
    ''' </summary>
    Private Sub UpdateRtfText()
        If _updating Then Return
        _updating = True
        Dim range As New TextRange(Document.ContentStart, Document.ContentEnd)
        Using stream As New MemoryStream()
            range.Save(stream, DataFormats.Rtf)
            RtfText = Encoding.Default.GetString(stream.ToArray())
        End Using
        _updating = False
    End Sub

End Class

''' <summary>
''' RichTextBox für die Textzellen der Belegpositionen; SelectedText ist der markierte Text.
''' </summary>
Public Class RichTextBoxWrapperControl
    Inherits RichTextBox

    ''' <summary>
    ''' Selection.Text yields the marked text as plain text, without its formatting.
    ''' </summary>
    Public ReadOnly Property SelectedText As String
        Get
            Return Selection.Text
        End Get
    End Property

End Class
