' Provides an on-screen keyboard that builds text in EnteredText and mirrors it into whichever
' TextBox in the parent window had focus. When the control gains focus it searches the window's
' text boxes for the focused one and adopts it, and adopting a different box copies that box's
' current text into EnteredText. Key handlers route through AddCharacter (two-symbol keys) or
' AddLetter (letters whose case depends on Shift and Caps Lock). OnPropertyChanged writes each
' EnteredText assignment back into the box and moves the caret to the end. Shift stays set until
' AddCharacter or AddLetter consumes it, while Caps Lock stays until pressed again.
Imports Ixtelix.Windows.Tools
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Interaktionslogik für KeyboardControl.xaml
''' </summary>
Public Class KeyboardControl
    Implements INotifyPropertyChanged

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

#Region "Field declarations"

    ''' <summary>
    ''' Shift is set by CmdShift_Click and cleared only by AddCharacter or AddLetter after use, so
    ''' Space, Enter, Tab, Backspace and Clear leave it pending for the next character key.
    ''' </summary>
    Private _shiftFlag As Boolean

    Protected Property ShiftFlag() As Boolean
        Get
            Return _shiftFlag
        End Get
        Set(ByVal value As Boolean)
            _shiftFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Only AddLetter reads this flag, so digits and symbols ignore Caps Lock.
    ''' </summary>
    Private _capsLockFlag As Boolean

    Protected Property CapsLockFlag() As Boolean
        Get
            Return _capsLockFlag
        End Get
        Set(ByVal value As Boolean)
            _capsLockFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, and VB's &amp; treats Nothing as an empty string, so the first append
    ''' works without initialisation.
    ''' </summary>
    Private _enteredText As String

    Public Property EnteredText() As String
        Get
            Return _enteredText
        End Get
        Set(ByVal value As String)

            ' No equality check here, so every assignment, even to the same value, goes through
            ' OnPropertyChanged and rewrites TextBox.Text.
            _enteredText = value
            OnPropertyChanged("EnteredText")

        End Set
    End Property

    Private _textBox As TextBox

    Public Property TextBox() As TextBox
        Get
            Return _textBox
        End Get
        Set(ByVal value As TextBox)
            ' Reassigning the same box does nothing, so EnteredText is reloaded from the box only
            ' when a different box, or Nothing, is selected.
            If Not Equals(_textBox, value) Then
                _textBox = value
                OnPropertyChanged("TextBox")
            End If
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler _
    Implements INotifyPropertyChanged.PropertyChanged
#End Region ' Field declarations

#Region "Methods declarations"

#Region "Local methods"

    ''' <summary>
    ''' Picks the target box each time this control or a child of it receives focus, by scanning
    ''' every TextBox in the enclosing Window.
    ''' </summary>
    Private Sub KeyboardControl_GotFocus(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.GotFocus

        '???WTF - Super hacky
        Dim item As Window = UIHelper.TryFindParent(Of Window)(Me)

        ' Without a parent window the current target is kept unchanged.
        If item IsNot Nothing Then

            Dim x = UIHelper.FindVisualChildren(Of TextBox)(item)

            If x IsNot Nothing Then
                ' If no box is focused, FirstOrDefault yields Nothing, and the character keys then
                ' append nothing until a box is found.
                TextBox = (From itm As TextBox In x Where (itm.IsFocused OrElse itm.IsKeyboardFocused)).FirstOrDefault()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Appends first normally or second when Shift is pending, then clears Shift. Example: Shift
    ''' then Cmd1 appends "!", and the next Cmd1 appends "1".
    ''' </summary>
    Private Sub AddCharacter(ByVal first As String, ByVal second As String)

        If TextBox Is Nothing Then
            Return
        End If

        If Not ShiftFlag Then

            EnteredText &= first
        Else
            EnteredText &= second

            ShiftFlag = False
        End If

    End Sub

    ''' <summary>
    ''' Caps Lock and Shift cancel each other. Example: Caps on plus Shift turns 'Q' into "q" and
    ''' clears Shift, and the next 'Q' gives "Q". The case change uses culture-aware
    ''' Char.ToLower/ToUpper, so umlauts such as 'Ö' map to "ö".
    ''' </summary>
    Private Sub AddLetter(ByVal input As Char)

        If TextBox Is Nothing Then
            Return
        End If

        If CapsLockFlag Then

            If ShiftFlag Then

                EnteredText &= Char.ToLower(input).ToString()
                ShiftFlag = False
            Else
                EnteredText &= Char.ToUpper(input).ToString()
            End If

        Else
            If ShiftFlag Then

                EnteredText &= Char.ToUpper(input).ToString()
                ShiftFlag = False
            Else
                EnteredText &= Char.ToLower(input).ToString()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps the property and the box in step before notifying listeners. For "TextBox", assigning
    ''' EnteredText re-enters this method with "EnteredText", which writes the same text back and
    ''' raises that event first, so listeners see EnteredText and then TextBox.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)

        Select Case propertyName

            Case "EnteredText"

                If TextBox IsNot Nothing Then
                    TextBox.Text = EnteredText

                    ' Every edit happens at the end of the text, so the caret is moved there
                    ' regardless of where the user last placed it.
                    TextBox.CaretIndex = TextBox.Text.Length
                End If


            Case "TextBox"

                If TextBox IsNot Nothing Then
                    EnteredText = TextBox.Text
                End If

        End Select

        ' Raised for every property name, after the synchronisation above has run.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

    End Sub


#End Region ' Local methods
#End Region ' Methods declarations


#Region "Button event handlers"

#Region "Number keys"
    ''' <summary>
    ''' Each number-row handler passes the unshifted symbol first and the shifted symbol second.
    ''' </summary>
    Private Sub CmdTilde_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        AddCharacter("`", "~")
    End Sub
    Private Sub Cmd1_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        AddCharacter("1", "!")
    End Sub
    Private Sub Cmd2_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        AddCharacter("2", "@")
    End Sub
    Private Sub Cmd3_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("3", "#")
    End Sub
    Private Sub Cmd4_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("4", "$")
    End Sub
    Private Sub Cmd5_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("5", "%")
    End Sub
    Private Sub Cmd6_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("6", "^")
    End Sub
    Private Sub Cmd7_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("7", "&")
    End Sub
    Private Sub Cmd8_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("8", "*")
    End Sub
    Private Sub Cmd9_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("9", "(")
    End Sub
    Private Sub Cmd0_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("0", ")")
    End Sub

#End Region ' Number keys

#Region "Controls: Minus,Plus,Backspace"
    Private Sub CmdMinus_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("-", "_")
    End Sub
    Private Sub CmdPlus_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("=", "+")
    End Sub
    Private Sub CmdBackspace_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        If TextBox Is Nothing Then
            Return
        End If

        ' Remove the last character from enteredText, if there is one.

        If Not String.IsNullOrEmpty(EnteredText) Then

            ' Drops exactly one character, so a CR LF added by Enter needs two presses. Example:
            ' "ab" becomes "a".
            EnteredText = EnteredText.Substring(0, EnteredText.Length - 1)
        End If

    End Sub
#End Region ' Controls: Minus,Plus,Backspace

#Region "Control: Space bar & Clear"

    Private Sub CmdSpaceBar_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        ' Unlike the character keys and Backspace, Space, Enter, Tab and Clear do not check
        ' TextBox, so they change EnteredText even when no box is targeted.
        EnteredText = EnteredText & " "
    End Sub

    Private Sub CmdClear_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        EnteredText = String.Empty
    End Sub
#End Region ' Control: Space bar & Clear

#Region "Control: Shift"

    Private Sub CmdShift_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Pressing Shift again does not cancel it; only a consuming character key clears it.
        ShiftFlag = True
    End Sub
#End Region ' Control: Shift

#Region "Characters: Comma, Colon, Question, Enter, Quotes, OR"
    Private Sub CmdQuestion_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Here the unshifted key gives "?" and Shift gives "/".
        AddCharacter("?", "/")
    End Sub
    Private Sub CmdColon_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter(".", ":")
    End Sub
    Private Sub CmdComma_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter(",", ";")
    End Sub
    Private Sub CmdEnter_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Appends carriage return plus line feed as two characters.
        EnteredText &= vbCrLf
    End Sub

#Region "Quotes & OR"

    Private Sub CmdQuotes_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Unshifted gives a double quote, and Shift gives a single quote.
        AddCharacter("""", "'")
    End Sub
    Private Sub CmdOR_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddCharacter("|", "\")
    End Sub
#End Region ' Quotes & OR

#End Region ' Characters: Comma, Colon, Question, Enter, Quotes, OR

#Region "Controls: Caps Lock"
    Private Sub CmdCapsLock_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        ' Toggles, so the state persists across any number of letters until the next press.
        If Not CapsLockFlag Then

            CapsLockFlag = True
        Else
            CapsLockFlag = False
        End If

    End Sub
#End Region ' Controls: Caps Lock

#Region "Controls: Tab Button"
    Private Sub CmdTab_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Inserts five spaces rather than a tab character.
        EnteredText &= ("     ")
    End Sub
#End Region ' Controls: Tab Button

#Region "Characters: Letters"

#Region "Characters: Letters QWERTY Keys"
    ''' <summary>
    ''' Letter handlers always pass the uppercase form, and AddLetter decides the final case.
    ''' </summary>
    Private Sub CmdQ_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Q"c)
    End Sub
    Private Sub CmdM_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("M"c)
    End Sub
    Private Sub CmdN_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("N"c)
    End Sub
    Private Sub CmdB_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("B"c)
    End Sub
    Private Sub CmdV_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("V"c)
    End Sub
    Private Sub CmdC_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("C"c)
    End Sub
    Private Sub CmdX_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("X"c)
    End Sub
    Private Sub CmdY_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Y"c)
    End Sub
    Private Sub CmdA_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("A"c)
    End Sub

    Private Sub CmdS_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("S"c)
    End Sub
    Private Sub CmdD_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("D"c)
    End Sub
    Private Sub CmdF_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("F"c)
    End Sub
    Private Sub CmdW_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("W"c)
    End Sub
    Private Sub CmdE_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("E"c)
    End Sub
    Private Sub CmdR_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("R"c)
    End Sub
    Private Sub CmdT_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("T"c)
    End Sub
    Private Sub CmdZ_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Z"c)
    End Sub
    Private Sub CmdU_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("U"c)
    End Sub
    Private Sub CmdI_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("I"c)
    End Sub
    Private Sub CmdO_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("O"c)
    End Sub
    Private Sub CmdP_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("P"c)
    End Sub
#End Region ' Characters: Letters QWERTY Keys

#Region "Characters: Letters ASDF Keys"

    Private Sub CmdG_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("G"c)
    End Sub
    Private Sub CmdH_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("H"c)
    End Sub
    Private Sub CmdJ_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("J"c)
    End Sub
    Private Sub CmdK_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("K"c)
    End Sub
    Private Sub CmdL_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("L"c)
    End Sub
#End Region ' Characters: Letters ASDF Keys  

#End Region ' Characters: Letters

#End Region ' Button event handlers

#Region "Umlauts"

    ''' <summary>
    ''' Umlauts go through AddLetter, so they obey Caps Lock and Shift like the other letters.
    ''' </summary>
    Private Sub CmdUmlautO_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Ö"c)
    End Sub
    Private Sub CmdUmlautA_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Ä"c)
    End Sub
    Private Sub CmdUmlautU_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        AddLetter("Ü"c)
    End Sub

#End Region ' Umlauts

End Class
