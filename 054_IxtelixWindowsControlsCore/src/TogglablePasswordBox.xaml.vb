Imports System.Windows

''' <summary>
''' Passwortfeld, dessen Inhalt sich über den Knopf daneben sichtbar machen lässt.
''' </summary>
Partial Public Class TogglablePasswordBox

    ''' <summary>
    ''' Text defaults to an empty string and binds two-way by default, so a plain XAML binding also
    ''' sends the typed password back to its source. OnTextChanged copies each new value into both
    ''' inner boxes.
    ''' </summary>
    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(
        "Text", GetType(String), GetType(TogglablePasswordBox), New FrameworkPropertyMetadata("", FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnTextChanged))

    ''' <summary>
    ''' Set while OnTextChanged writes the inner boxes, so the change events those writes raise do
    ''' not assign Text again and start a loop.
    ''' </summary>
    Private _updating As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' True zeigt das Passwort als Text.
    ''' </summary>
    Public Property ShowPassword As Boolean
        Get
            ' Reads the toggle button directly, so an indeterminate (Nothing) state counts as
            ' hidden.
            Return btnShow.IsChecked = True
        End Get
        Set(value As Boolean)
            btnShow.IsChecked = value
        End Set
    End Property

    Public Property ShowButtonVisibility As Visibility
        Get
            Return btnShow.Visibility
        End Get
        Set(value As Visibility)
            btnShow.Visibility = value
            ' Hiding the button also switches back to the masked box, so the password is never
            ' left visible with no control to hide it.
            If value <> Visibility.Visible Then ShowPassword = False
        End Set
    End Property

    Private Shared Sub OnTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As TogglablePasswordBox = CType(d, TogglablePasswordBox)
        If ctrl._updating Then Return
        ctrl._updating = True
        ' Both boxes always hold the same content, so switching between them shows the same
        ' password. A Nothing value is stored as an empty string.
        ctrl.pwdBox.Password = If(CStr(e.NewValue), "")
        ctrl.txtBox.Text = If(CStr(e.NewValue), "")
        ctrl._updating = False
    End Sub

    Private Sub pwdBox_PasswordChanged(sender As Object, e As RoutedEventArgs) Handles pwdBox.PasswordChanged
        ' Typing here sets Text, and OnTextChanged then copies the value into txtBox as well.
        If Not _updating Then Text = pwdBox.Password
    End Sub

    Private Sub txtBox_TextChanged(sender As Object, e As RoutedEventArgs) Handles txtBox.TextChanged
        If Not _updating Then Text = txtBox.Text
    End Sub

    ''' <summary>
    ''' Handles both Checked and Unchecked, so exactly one of the two boxes is visible after every
    ''' toggle.
    ''' </summary>
    Private Sub btnShow_Changed(sender As Object, e As RoutedEventArgs) Handles btnShow.Checked, btnShow.Unchecked
        txtBox.Visibility = If(ShowPassword, Visibility.Visible, Visibility.Collapsed)
        pwdBox.Visibility = If(ShowPassword, Visibility.Collapsed, Visibility.Visible)
    End Sub

End Class
