' Hosts a rich-text box and a formatting toolbar in a dialog window, and reports the outcome
' through DialogResult. Text assigned through RtfText is remembered so that closing can detect
' edits. The OK and Cancel handlers mark the close as deliberate, while any other close with
' changed text asks whether to keep the changes. Selection changes in the text box refresh the
' toolbar, and font or size picks in the toolbar are applied back to the selected text. Window
' size and position are restored on initialization and stored on close.
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

''' <summary>
''' Esta clase representa la ventana en la que
''' se puede usar para editar un contenido como RTF.
''' </summary>
Partial Public Class RtfEditorWindow
    Inherits System.Windows.Window

    ''' <summary>
    ''' Obtiene/Define el documento que ha de editarse.
    ''' </summary>
    Public Property CustomDocument As System.Windows.Documents.FlowDocument
        Get
            Return Me.rtfTextBox.CustomDocument

        End Get
        Set(value As System.Windows.Documents.FlowDocument)
            Me.rtfTextBox.CustomDocument = value

        End Set
    End Property

    ''' <summary>
    ''' Obtiene/Define el texto, que está en forma RTF, que ha de editarse.
    ''' </summary>
    Public Property RtfText As String
        Get
            Return Me.rtfTextBox.RtfText

        End Get
        Set(value As String)
            ' Keeping the assigned text lets the Closing handler tell whether anything was edited;
            ' content set only through CustomDocument leaves this comparison value unchanged.
            origText = value
            Me.rtfTextBox.RtfText = value

        End Set
    End Property
    ''' <summary>
    ''' Set by the OK and Cancel handlers so that Closing skips the unsaved-changes prompt once the
    ''' user has already chosen.
    ''' </summary>
    Private btnClicked As Boolean = False
    Private origText As String

   
    Private Sub BtnRtbOK_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        btnClicked = True
        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub BtnCancel_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        btnClicked = True
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub RtfEditorWindow_Closing(sender As System.Object, e As CancelEventArgs) Handles Me.Closing

        ' The prompt appears only for a loaded window closed some other way, such as the title-bar
        ' button, whose text differs from what RtfText was set to. Cancel keeps the window open
        ' and returns before the size is stored, Yes closes with DialogResult True, and No closes
        ' without setting it.
        If Me.IsLoaded AndAlso Not btnClicked AndAlso Not String.Equals(origText, Me.RtfText) Then
            Dim result As MessageBoxResult
            result = MessageBox.Show("Sie haben Änderungen vorgenommen, möchten Sie diese übernehmen?", "RTF Editor", MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Cancel)
            If result = MessageBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            ElseIf result = MessageBoxResult.Yes Then
                Me.DialogResult = True

            End If

        End If
        ' Reached on every close that is not cancelled, so the next window opens with this size
        ' and position.
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)

    End Sub
    Private Sub RtfEditorWindow_Initialized(sender As Object, e As System.EventArgs) Handles Me.Initialized

        ' Restoring here applies the stored size and position before the window first appears.
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)

    End Sub


    Private Sub RtfEditorWindow_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        rtfTextBox.Focus()

    End Sub

    Private Sub rtfTextBox_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Mirrors the formatting at the caret or selection in the toolbar's buttons and combo
        ' boxes.
        rtbToolbar.SynchronizeWith(rtfTextBox.Selection)

    End Sub
    Private Sub RtbToolbar_SelectionChanged(sender As Object, e As System.Windows.Controls.SelectionChangedEventArgs)
        Dim cbx As ComboBox = TryCast(e.OriginalSource, ComboBox)

        If (cbx IsNot Nothing) Then


            ' The combo boxes are told apart by Name; selection changes from any other combo box
            ' are ignored.
            Select Case cbx.Name
                Case "fonts"

                    ApplyOnSelection(TextElement.FontFamilyProperty, rtbToolbar.fonts.SelectedItem)

                Case "fontSizeRtf"

                    ' Nothing is applied while no size is selected; the list holds points, and the
                    ' value is converted because WPF FontSize is measured in device-independent
                    ' pixels.
                    If rtbToolbar.fontSizeRtf.SelectedValue IsNot Nothing Then
                        Dim value As Double = CDbl(rtbToolbar.fontSizeRtf.SelectedValue)
                        ApplyOnSelection(TextElement.FontSizeProperty, HelpFunc.PointToPixel(value, Me))
                    End If

            End Select
        End If

    End Sub

    Public Sub ApplyOnSelection(ByVal dependencyProp As DependencyProperty, ByVal value As Object)

        ' A null value means nothing was picked, so the selection is left as it is; afterwards
        ' focus moves back to the window from the combo box.
        If (value IsNot Nothing) Then
            Me.rtfTextBox.Selection.ApplyPropertyValue(dependencyProp, value)
            Me.Focus()
        End If

    End Sub
    Private Sub rtfTextBox_IsKeyboardFocusedChanged(ByVal sender As Object, ByVal e As DependencyPropertyChangedEventArgs) Handles rtfTextBox.IsKeyboardFocusedChanged

        ' Keeps the selection highlight at 0.4 opacity whenever the text box gains or loses
        ' keyboard focus.
        rtfTextBox.SelectionOpacity = 0.4

    End Sub

    ''' <summary>
    ''' Despite its name, this runs on MouseEnter and sets the same highlight opacity.
    ''' </summary>
    Private Sub RtbPopUpWindow_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs) Handles Me.MouseEnter
        rtfTextBox.SelectionOpacity = 0.4

    End Sub

End Class
