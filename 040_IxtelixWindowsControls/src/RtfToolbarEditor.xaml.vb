' Formatting toolbar that fills its font-size list on first load, steps the size up or down within
' 6 to 72, and mirrors a text selection in its bold, italic, underline, size and font controls.
' SynchronizeWith is the entry point: it reads each formatting property from the selection and,
' only when the selection has one uniform value, passes it to a setter that updates the matching
' control. Applying a choice back to the text is left to the host, which listens for the controls'
' selection changes.
Imports System.Linq
Imports System.Windows.Markup
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Documents.Serialization
Imports Ixtelix.Windows.Tools

Partial Public Class RtfToolbarEditor
    Inherits UserControl

    ''' <summary>
    ''' Prevents adding the sizes twice if Loaded fires again, for example when the control is
    ''' re-added to the visual tree.
    ''' </summary>
    Private sizesLoaded As Boolean

    Private Sub RtbToolbarEditor_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If Me.sizesLoaded Then Exit Sub
        Me.sizesLoaded = True

        Dim i As Double = 1
        i = 6

        ' Adds the whole sizes 6 through 72 inclusive (67 entries), which are the same bounds the
        ' increase and decrease buttons keep.
        Do
            Me.fontSizeRtf.Items.Add(i)
            i += 1

        Loop Until i > 72

    End Sub

    Private Sub mbtnIncreaseSize_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles mbtnIncreaseSize.Click

        Dim fontSize As Double = CDbl(Me.fontSizeRtf.SelectedValue)

        ' 72 is the upper limit; for example, 12 becomes 13, and setting SelectedValue to a listed
        ' value selects that entry.
        If Not fontSize = 72 Then
            Me.fontSizeRtf.SelectedValue = fontSize + 1
        End If

    End Sub

    Private Sub mbtnDecreaseFontSize_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles mbtnDecreaseFontSize.Click
        Dim fontSize As Double = CDbl(Me.fontSizeRtf.SelectedValue)

        ' 6 is the lower limit, matching the first entry in the list.
        If Not fontSize = 6 Then
            Me.fontSizeRtf.SelectedValue = fontSize - 1
        End If

    End Sub

    Private Sub SetFontWeight(ByVal weight As FontWeight)
        Me.bold.IsChecked = (weight = FontWeights.Bold)

    End Sub
    Private Sub SetFontStyle(ByVal style As FontStyle)
        Me.italic.IsChecked = (style = FontStyles.Italic)

    End Sub

    Private Sub SetTextDecoration(ByVal decoration As TextDecorationCollection)
        ' Checked if any decoration in the collection is an underline, so a strikethrough on its
        ' own leaves the button unchecked.
        Me.underline.IsChecked = decoration.Any(Function(d) d.Location = TextDecorationLocation.Underline)

    End Sub

    Private Sub SetFontSize(ByVal value As Double)
        ' Rounded to whole points so that the value matches a list entry; for example, a converted
        ' 11.6 becomes 12.
        Me.fontSizeRtf.SelectedValue = Math.Round(HelpFunc.PixelToPoint(value, Me), 0)

    End Sub
    Private Sub SetFontFamily(ByVal value As FontFamily)
        Me.fonts.SelectedItem = value

    End Sub

    Private Shared Sub Synchronize(Of T)(ByVal selection As TextSelection, ByVal [property] As DependencyProperty, ByVal methodToCall As Action(Of T))
        Dim value As Object = selection.GetPropertyValue([property])
        ' GetPropertyValue returns UnsetValue when the selection spans differing values, and in
        ' that case the control keeps showing its previous state.
        If Not value.Equals(DependencyProperty.UnsetValue) Then

            methodToCall(CType(value, T))

        End If

    End Sub

    Private IsSynchronizing As Boolean

    Public Sub SynchronizeWith(ByVal selection As TextSelection)
        Me.IsSynchronizing = True
        Synchronize(Of Double)(selection, TextElement.FontSizeProperty, AddressOf Me.SetFontSize)
        Synchronize(Of FontWeight)(selection, TextElement.FontWeightProperty, AddressOf Me.SetFontWeight)
        Synchronize(Of FontStyle)(selection, TextElement.FontStyleProperty, AddressOf Me.SetFontStyle)
        Synchronize(Of TextDecorationCollection)(selection, Inline.TextDecorationsProperty, AddressOf Me.SetTextDecoration)
        Synchronize(Of FontFamily)(selection, TextElement.FontFamilyProperty, AddressOf Me.SetFontFamily)
        Me.IsSynchronizing = False
    End Sub

End Class
