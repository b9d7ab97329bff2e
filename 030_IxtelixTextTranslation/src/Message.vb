Imports System.Windows.Forms

''' <summary>
''' Dialog, der eine Meldung aus der Meldungsdatei mit einer OK-Schaltfläche anzeigt.
''' </summary>
Public Class Message
    Inherits Form

    ''' <summary>
    ''' _content does the message lookup; the form's FileNameSuffix and Parameters only pass through
    ''' to it.
    ''' </summary>
    Private ReadOnly _content As New MessageBoxContent()
    Private ReadOnly _picture As New PictureBox With {.Dock = DockStyle.Left, .Width = 48, .SizeMode = PictureBoxSizeMode.CenterImage}
    Private ReadOnly _label As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
    ''' <summary>
    ''' With DialogResult OK, a click closes the modal dialog and ShowDialog returns OK;
    ''' AcceptButton below makes Enter do the same.
    ''' </summary>
    Private ReadOnly _okButton As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Drawing.Size(420, 160)
        ' WinForms docks the last added control first, so the button takes the bottom, the picture
        ' the left, and the label, added first, fills what remains.
        Controls.Add(_label)
        Controls.Add(_picture)
        Controls.Add(_okButton)
        AcceptButton = _okButton
        Dim ico As Drawing.Icon = Icons.info_ixtelix
        ' With no icon, the picture box stays empty.
        If ico IsNot Nothing Then _picture.Image = ico.ToBitmap()
    End Sub

    Public Property FileNameSuffix() As String
        Get
            Return _content.FileNameSuffix
        End Get
        Set(value As String)
            ' Set this before Parameters: the Parameters setter builds the text at once with the
            ' current suffix, and changing the suffix later does not refresh the label.
            _content.FileNameSuffix = value
        End Set
    End Property

    Public Property Parameters() As MessageParameters
        Get
            Return _content.Parameters
        End Get
        Set(value As MessageParameters)
            _content.Parameters = value
            ' The caption is always the product name; Parameters set to Nothing give an empty
            ' label.
            Text = _content.MessageBoxProperties.caption
            _label.Text = _content.MessageBoxProperties.text
        End Set
    End Property

End Class
