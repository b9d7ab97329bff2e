' Provides an on-screen keypad that edits the editable TextBox that held focus inside the same
' parent UserControl. When the keypad gains focus it finds that box. The number, backspace and
' clear keys then rewrite EnteredText. Each assignment through that property copies the value into
' the box and moves the caret to the end. The Enter key only raises EnterKeyClicked and leaves the
' handling to subscribers.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports Ixtelix.Windows.Tools


Public Class KeypadControl
Implements INotifyPropertyChanged

  ''' <summary>
  ''' The key handlers write this field directly so they can pick up the box's current text without
  ''' pushing it back, before the property setter applies the edit.
  ''' </summary>
  Private _enteredText As String
  Private _textBox As TextBox

  Public Property EnteredText As String
    Set(value As String)
      _enteredText = value
      OnPropertyChanged("EnteredText")
    End Set
    Get
      Return _enteredText
    End Get
  End Property

  Public Property TextBox As TextBox
    Set(ByVal value As TextBox)
      If Not Equals(_textBox, value) Then
        _textBox = value
        OnPropertyChanged("TextBox")
      End If
    End Set
    Get
      Return _textBox
    End Get
  End Property

  Public Sub New()
    InitializeComponent()
  End Sub

  Private Sub KeypadControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
    Dim parentControl As UserControl = UIHelper.TryFindParent(Of UserControl)(Me)
    If parentControl IsNot Nothing Then
      Dim children = UIHelper.FindVisualChildren(Of TextBox)(parentControl)
      If children IsNot Nothing Then
        ' Picks the first descendant TextBox that is focused and editable; when none qualifies,
        ' TextBox becomes Nothing and the number and backspace keys do nothing.
        TextBox = children.Where(Function(itm) (itm.IsFocused OrElse itm.IsKeyboardFocused) AndAlso Not itm.IsReadOnly).FirstOrDefault
      End If

    End If
  End Sub

  Private Sub NumberKey_Click(sender As Object, e As RoutedEventArgs)
    If TextBox Is Nothing Then Exit Sub

    Dim clickedButton As Button = TryCast(sender, Button)
    If clickedButton Is Nothing Then Exit Sub
    Dim tbtext As Single
    ' Text that parses as zero is cleared so the digit replaces it, e.g. "0" then key 5 gives "5";
    ' otherwise "12" then key 3 gives "123".
    If Single.TryParse(TextBox.Text, tbtext) AndAlso tbtext = 0 Then EnteredText = String.Empty Else _enteredText = TextBox.Text

    EnteredText &= clickedButton.Content.ToString

  End Sub

  Private Sub ClearKey_Click(sender As Object, e As RoutedEventArgs) Handles ClearKey.Click
    EnteredText = String.Empty
  End Sub

  Private Sub BackspaceKey_Click(sender As Object, e As RoutedEventArgs) Handles BackspaceKey.Click
    If TextBox Is Nothing Then Exit Sub

    ' Removes the last character of the box's text. An empty value is left unchanged.
    _enteredText = TextBox.Text
    If Not String.IsNullOrEmpty(EnteredText) Then EnteredText = EnteredText.Substring(0, EnteredText.Length - 1)
  End Sub

  Private Sub EnterKey_Click(sender As Object, e As RoutedEventArgs) Handles EnterKey.Click
    RaiseEvent EnterKeyClicked(Me, System.EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Only EnteredText changes write to the box; with no target box the value is kept and the event
  ''' still fires.
  ''' </summary>
  Protected Overridable Sub OnPropertyChanged(propertyName As String)
    Select Case propertyName
      Case "EnteredText"
        If TextBox IsNot Nothing Then
          TextBox.Text = EnteredText
          TextBox.CaretIndex = TextBox.Text.Length
        End If
    End Select
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
  End Sub
  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

  Public Event EnterKeyClicked As EventHandler
  Protected Friend Sub OnEnterKeyClicked()
    RaiseEvent EnterKeyClicked(Me, EventArgs.Empty)
  End Sub


End Class
