Imports System.Windows

''' <summary>
''' Routed-Event-Argumente, mit denen ein Handler die Aktion abbrechen kann.
''' </summary>
Public Class CancelRoutedEventArgs
    Inherits RoutedEventArgs

    Public Sub New(routedEvent As RoutedEvent, source As Object)
        MyBase.New(routedEvent, source)
    End Sub

    Public Property Cancel As Boolean

End Class

Public Delegate Sub CancelRoutedEventHandler(sender As Object, e As CancelRoutedEventArgs)

''' <summary>
''' Meldet, welcher Bearbeitungsknopf gedrückt wurde; Cancel unterbindet die Aktion.
''' </summary>
Public Class ButtonClickRoutedEventArgs
    Inherits CancelRoutedEventArgs

    Public Sub New(routedEvent As RoutedEvent, source As Object, button As ButtonType)
        MyBase.New(routedEvent, source)
        Me.Button = button
    End Sub

    Public ReadOnly Property Button As ButtonType

End Class

Public Delegate Sub ButtonClickRoutedEventHandler(sender As Object, e As ButtonClickRoutedEventArgs)

''' <summary>
''' Die Knöpfe der Bearbeitungsleiste.
''' </summary>
Public Enum ButtonType
    [New]
    Save
    Apply
    Cancel
    Delete
    Close
    Copy
End Enum

''' <summary>
''' Zustand der Daten, nach dem EditButtonsControl seine Knöpfe freigibt.
''' </summary>
Public Enum DataAction
    ''' <summary>Kein Datensatz gewählt: nur Neu.</summary>
    NoSelection
    ''' <summary>Ungespeicherte Änderungen: Speichern und Abbrechen.</summary>
    Changed
    ''' <summary>Ruhezustand nach Speichern oder Abbrechen: Neu und Löschen.</summary>
    AdditionalKind
End Enum
