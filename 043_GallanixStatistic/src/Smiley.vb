Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Animation

''' <summary>
''' One rating face of the kiosk (RecStatisticMainControl): SmileyFace 1 good, 2 average, 3 bad
''' (the value a RecyclingStatistic stores); tapped it is selected, StartBlinking makes it blink.
''' The face is a text glyph in the inherited font size.
''' </summary>
Public Class Smiley
    Inherits Border

    Private ReadOnly _face As New TextBlock With {.Margin = New Thickness(20, 0, 20, 0)}
    Private _smileyFace As Integer

    Public Sub New()
        Child = _face
        CornerRadius = New CornerRadius(10)
        BorderThickness = New Thickness(3)
        BorderBrush = Brushes.Transparent
        Background = Brushes.Transparent
    End Sub

    Public Property SmileyFace As Integer
        Get
            Return _smileyFace
        End Get
        Set(value As Integer)
            _smileyFace = value
            Select Case value
                Case 1
                    _face.Text = ChrW(&H263A)
                Case 2
                    _face.Text = "😐"
                Case Else
                    _face.Text = ChrW(&H2639)
            End Select
        End Set
    End Property

    Public Property IsSelected As Boolean
        Get
            Return BorderBrush Is Brushes.SteelBlue
        End Get
        Set(value As Boolean)
            BorderBrush = If(value, Brushes.SteelBlue, Brushes.Transparent)
        End Set
    End Property

    Public Sub StartBlinking()
        _face.BeginAnimation(OpacityProperty, New DoubleAnimation(1, 0.3, TimeSpan.FromSeconds(0.6)) With {.AutoReverse = True, .RepeatBehavior = RepeatBehavior.Forever})
    End Sub

End Class
