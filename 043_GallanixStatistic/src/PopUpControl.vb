Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The thank-you popup of the kiosk: BackgroundText, and a running bar (the ticker) while the
''' popup waits for its timer.
''' </summary>
Public Class PopUpControl
    Inherits Border

    ''' <summary>
    ''' Message text read and set through BackgroundText; it wraps onto further lines instead of
    ''' being cut at the popup's width.
    ''' </summary>
    Private ReadOnly _text As New TextBlock With {.FontSize = 40, .Margin = New Thickness(40), .TextWrapping = TextWrapping.Wrap}
    ''' <summary>
    ''' Hidden, not Collapsed, so the bar keeps its space and the popup does not change size when
    ''' the ticker starts or stops.
    ''' </summary>
    Private ReadOnly _ticker As New ProgressBar With {.Height = 10, .Margin = New Thickness(40, 0, 40, 20), .Visibility = Visibility.Hidden}

    Public Sub New()
        Background = Brushes.White
        BorderBrush = Brushes.SteelBlue
        BorderThickness = New Thickness(3)
        ' The text sits above the ticker in one vertical stack, which is the popup's only child.
        Dim panel As New StackPanel
        panel.Children.Add(_text)
        panel.Children.Add(_ticker)
        Child = panel
    End Sub

    Public Property BackgroundText As String
        Get
            Return _text.Text
        End Get
        Set(value As String)
            _text.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Indeterminate mode keeps the bar running without any value to update; StopTicker resets both
    ''' settings.
    ''' </summary>
    Public Sub StartTicker()
        _ticker.IsIndeterminate = True
        _ticker.Visibility = Visibility.Visible
    End Sub

    Public Sub StopTicker()
        _ticker.IsIndeterminate = False
        _ticker.Visibility = Visibility.Hidden
    End Sub

End Class
