''' <summary>
''' Dialog für einen Start ohne Argumente: die Parameter werden in einer Eigenschaftenliste
''' bearbeitet; OK prüft sie, Hilfe öffnet die Beschreibung der Parameter.
''' </summary>
Friend Class ParameterDialog
  Inherits Form

  Private ReadOnly _grid As New PropertyGrid With {.Dock = DockStyle.Fill, .PropertySort = PropertySort.Categorized}
  Private _parameters As Parameters

  Public Sub New()
    Text = "DB-Migration Tool"
    Width = 560
    Height = 600
    StartPosition = FormStartPosition.CenterScreen

    Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
    ' Cancel closes the dialog through its DialogResult alone. OK has none, so OkButton_Click
    ' decides whether the dialog closes.
    Dim cancelButton As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
    Dim okButton As New Button With {.Text = "OK"}
    Dim helpButton As New Button With {.Text = "Hilfe"}
    AddHandler okButton.Click, AddressOf OkButton_Click
    AddHandler helpButton.Click, Sub() OpenDocumentation()
    buttons.Controls.AddRange({cancelButton, okButton, helpButton})
    Controls.Add(_grid)
    Controls.Add(buttons)
    AcceptButton = okButton
    ' Me is needed because the local cancelButton has the same name as the form property.
    Me.CancelButton = cancelButton
  End Sub

  Public Property Parameters As Parameters
    Get
      Return _parameters
    End Get
    Set(value As Parameters)
      _parameters = value
      ' BeginEdit starts an edit session on assignment, so the EndEdit in OkButton_Click validates
      ' whatever the user changed in the grid.
      _parameters?.BeginEdit()
      _grid.SelectedObject = value
    End Set
  End Property

  Private Sub OkButton_Click(sender As Object, e As EventArgs)
    ' Parameters must be assigned before OK is pressed. EndEdit runs Validating, which fills
    ' ErrorMsgs.
    _parameters.EndEdit()
    If _parameters.HasErrors Then
      MessageBox.Show(_parameters.ErrorMsgs.CreateErrorText(), Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      ' A new edit session is opened and DialogResult stays unset, so the dialog stays open for
      ' corrections and OK can validate again.
      _parameters.BeginEdit()
    Else
      ' Setting DialogResult closes the modal dialog and returns OK to the caller of ShowDialog.
      DialogResult = DialogResult.OK
    End If
  End Sub

End Class
