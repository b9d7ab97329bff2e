Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Knopf mit Bild und Text.
''' </summary>
Public Class ImageButton
    Inherits Button

    ''' <summary>
    ''' Image, ImageSource and Text share one change callback, so changing any of them rebuilds the
    ''' generated content.
    ''' </summary>
    Public Shared ReadOnly ImageProperty As DependencyProperty = DependencyProperty.Register(
        "Image", GetType(ImageSource), GetType(ImageButton), New PropertyMetadata(Nothing, AddressOf OnImageOrTextChanged))

    ''' <summary>
    ''' Anderer Name für Image, den manche Masken verwenden.
    ''' </summary>
    Public Shared ReadOnly ImageSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ImageSource", GetType(ImageSource), GetType(ImageButton), New PropertyMetadata(Nothing, AddressOf OnImageOrTextChanged))

    Public Shared ReadOnly TextProperty As DependencyProperty = DependencyProperty.Register(
        "Text", GetType(String), GetType(ImageButton), New PropertyMetadata(Nothing, AddressOf OnImageOrTextChanged))

    Public Property Image As ImageSource
        Get
            Return CType(GetValue(ImageProperty), ImageSource)
        End Get
        Set(value As ImageSource)
            SetValue(ImageProperty, value)
        End Set
    End Property

    Public Property ImageSource As ImageSource
        Get
            Return CType(GetValue(ImageSourceProperty), ImageSource)
        End Get
        Set(value As ImageSource)
            SetValue(ImageSourceProperty, value)
        End Set
    End Property

    Public Property Text As String
        Get
            Return CStr(GetValue(TextProperty))
        End Get
        Set(value As String)
            SetValue(TextProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Baut den Inhalt aus Bild und Text, solange kein eigener Inhalt gesetzt ist.
    ''' </summary>
    Private Shared Sub OnImageOrTextChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim btn As ImageButton = CType(d, ImageButton)
        ' Content built here is remembered in _builtContent. Content that someone else sets is
        ' left alone, and later changes no longer rebuild it. If Content is reset to Nothing,
        ' rebuilding resumes.
        If btn.Content IsNot Nothing AndAlso btn.Content IsNot btn._builtContent Then Return
        Dim panel As New StackPanel With {.Orientation = Orientation.Horizontal}
        ' Image takes precedence when both Image and ImageSource are set.
        Dim img As ImageSource = If(btn.Image, btn.ImageSource)
        ' The picture is always 16 by 16, whatever ContentImageWidth says.
        If img IsNot Nothing Then panel.Children.Add(New Image With {.Source = img, .Width = 16, .Height = 16, .Margin = New Thickness(2)})
        ' An empty or Nothing Text adds no TextBlock. With neither an image nor text, the content
        ' is an empty panel.
        If Not String.IsNullOrEmpty(btn.Text) Then panel.Children.Add(New TextBlock With {.Text = btn.Text, .VerticalAlignment = VerticalAlignment.Center, .Margin = New Thickness(2)})
        ' The panel is recorded before it is assigned, so the check above recognises it as
        ' generated on the next change.
        btn._builtContent = panel
        btn.Content = panel
    End Sub

    Private _builtContent As Object

    ''' <summary>
    ''' Art des Knopfs (z. B. Copy), wie eine Maske ihn auszeichnet.
    ''' </summary>
    Public Shared ReadOnly ButtonTypeProperty As DependencyProperty = DependencyProperty.Register(
        "ButtonType", GetType(ButtonType), GetType(ImageButton))

    ''' <summary>
    ''' ButtonTypeProperty is registered without metadata, so it defaults to the enum's zero value
    ''' and has no effect on the generated content.
    ''' </summary>
    Public Property ButtonType As ButtonType
        Get
            Return CType(GetValue(ButtonTypeProperty), ButtonType)
        End Get
        Set(value As ButtonType)
            SetValue(ButtonTypeProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' Is3D and ContentImageWidth have no change callbacks and are not read by the content built
    ''' here. Only styles or templates that bind to them use them, and the NaN default means no
    ''' width is set.
    ''' </summary>
    Public Shared ReadOnly Is3DProperty As DependencyProperty = DependencyProperty.Register("Is3D", GetType(Boolean), GetType(ImageButton), New PropertyMetadata(False))
    Public Shared ReadOnly ContentImageWidthProperty As DependencyProperty = DependencyProperty.Register("ContentImageWidth", GetType(Double), GetType(ImageButton), New PropertyMetadata(Double.NaN))

    ''' <summary>
    ''' True: der Knopf wird erhaben gezeichnet (für Stile, die darauf reagieren).
    ''' </summary>
    Public Property Is3D As Boolean
        Get
            Return CBool(GetValue(Is3DProperty))
        End Get
        Set(value As Boolean)
            SetValue(Is3DProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Breite des Bildes im Inhalt (für Stile, die ein Bild zeigen).
    ''' </summary>
    Public Property ContentImageWidth As Double
        Get
            Return CDbl(GetValue(ContentImageWidthProperty))
        End Get
        Set(value As Double)
            SetValue(ContentImageWidthProperty, value)
        End Set
    End Property

End Class
