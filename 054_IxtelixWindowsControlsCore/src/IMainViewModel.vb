''' <summary>
''' Die Bearbeitungsbefehle eines Hauptfensters (Neu, Speichern, Abbrechen, Löschen), die
''' MainControl und EditButtonsControl aufrufen.
''' </summary>
Public Interface IMainViewModel
    Function CreateNew() As Boolean
    Function Save() As Boolean
    Function Cancel() As Boolean
    Function Delete() As Boolean
End Interface
