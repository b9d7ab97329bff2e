' Keeps an AvalonEdit TextEditor's text in two-way sync with a bindable attached string property.
' Property changes push text into the editor, and editor edits push text back into the property; a
' shared set of editors that are mid-update stops each direction from echoing into the other.
Imports System.Windows
Imports ICSharpCode.AvalonEdit

Friend NotInheritable Class AvalonEditHelper
    ''' <summary>
    ''' An editor is held only inside a Try/Finally while one side is written, so the set is empty
    ''' between updates.
    ''' </summary>
    Private Shared ReadOnly _updatingEditors As HashSet(Of TextEditor) = New HashSet(Of TextEditor)()

    Public Shared ReadOnly BoundTextProperty As DependencyProperty = DependencyProperty.RegisterAttached("BoundText", GetType(String), GetType(AvalonEditHelper), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, New PropertyChangedCallback(AddressOf OnBoundTextChanged)))

    Public Shared Function GetBoundText(obj As DependencyObject) As String
        Return DirectCast(obj.GetValue(BoundTextProperty), String)
    End Function

    Public Shared Sub SetBoundText(obj As DependencyObject, value As String)
        obj.SetValue(BoundTextProperty, value)
    End Sub

    Private Shared Sub OnBoundTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim editor As TextEditor = TryCast(d, TextEditor)
        If editor Is Nothing Then Return
        ' Attaches the TextChanged handler once per editor: removing it first keeps a later
        ' BoundText change from adding it twice, and no shared list holds the editor.
        RemoveHandler editor.TextChanged, AddressOf EditorTextChanged
        AddHandler editor.TextChanged, AddressOf EditorTextChanged

        ' The change came from EditorTextChanged, so the editor already has this text.
        If _updatingEditors.Contains(editor) Then Return

        Dim newText As String = TryCast(e.NewValue, String)
        ' A null bound value clears the editor.
        If newText Is Nothing Then newText = String.Empty
        If editor.Text <> newText Then
            _updatingEditors.Add(editor)
            Try
                editor.Text = newText
            Finally
                _updatingEditors.Remove(editor)
            End Try
        End If
    End Sub

    Private Shared Sub EditorTextChanged(sender As Object, e As EventArgs)
        Dim editor As TextEditor = TryCast(sender, TextEditor)
        If editor Is Nothing Then Return
        If _updatingEditors.Contains(editor) Then Return
        _updatingEditors.Add(editor)
        Try
            ' This raises OnBoundTextChanged, which returns early because the editor is in the
            ' set.
            SetBoundText(editor, editor.Text)
        Finally
            _updatingEditors.Remove(editor)
        End Try
    End Sub
End Class
