' Edit panel for a DispoPrio bound through DataContext, with a note length counter, a color picker
' that stores the chosen color as a decimal ARGB string, and a button that clears that color. The
' DispoPrio property caches the cast DataContext, and DataContextChanged drops that cache so a new
' binding is picked up.
Imports System.Windows
Imports System.Windows.Controls
Imports Api.Disposition

Public Class DispoPrioDetailsControl

	Private _dispoPrio As DispoPrio

	Public ReadOnly Property DispoPrio As DispoPrio
		Get
			If _dispoPrio Is Nothing Then
				_dispoPrio = TryCast(DataContext, DispoPrio)
			End If
			Return _dispoPrio
		End Get
	End Property

	Sub New()
		' Dieser Aufruf ist für den Designer erforderlich.
		InitializeComponent()
	End Sub

	Private Sub SystemParamControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
		' Clearing the cache makes the next DispoPrio read cast the new DataContext instead of
		' returning the old object.
		_dispoPrio = Nothing
	End Sub

	Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As TextChangedEventArgs)
		LbMaxLengthNote.Content = $"({txtNote.Text.Length}/{txtNote.MaxLength})"
	End Sub

	Private Sub btnColor_Click(sender As Object, e As RoutedEventArgs)
		If DispoPrio IsNot Nothing Then
			Using colorDialog As New System.Windows.Forms.ColorDialog
				If Not String.IsNullOrWhiteSpace(DispoPrio.DispoPrioColor) Then
					' The stored string is converted back to an integer ARGB value, and a
					' non-numeric string throws here.
					colorDialog.Color = System.Drawing.Color.FromArgb(CInt(DispoPrio.DispoPrioColor))
				End If
				If colorDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
					Dim scb As New Media.SolidColorBrush
					scb.Color = Media.Color.FromArgb(colorDialog.Color.A, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B)
					' Stored as the signed ARGB integer's text, so opaque red (FF,FF,00,00)
					' becomes "-65536".
					DispoPrio.DispoPrioColor = colorDialog.Color.ToArgb.ToString
				End If
			End Using
		End If
	End Sub

	Private Sub BtnDeleteColor_Click(sender As Object, e As RoutedEventArgs)
		If DispoPrio IsNot Nothing Then
			DispoPrio.DispoPrioColor = Nothing
		End If
	End Sub
End Class
