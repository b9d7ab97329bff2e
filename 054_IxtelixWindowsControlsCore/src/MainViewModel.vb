Imports System.Collections
Imports Ixtelix.Data

''' <summary>
''' View-Model eines Hauptfensters über einer Tabelle (ItemsSource) mit dem aktuellen Datensatz
''' (Current). Neu, Speichern, Abbrechen und Löschen arbeiten auf Tabelle und Datensatz; die
''' Fenster überschreiben sie mit ihren eigenen Prüfungen.
''' </summary>
Public Class MainViewModel
    Inherits ViewModelBase
    Implements IMainViewModel

    Private _itemsSource As IEnumerable
    Private _current As Object

    Public Sub New(itemsSource As IEnumerable)
        _itemsSource = itemsSource
    End Sub

    Public Event CurrentChanged As EventHandler

    Public ReadOnly Property ItemsSource As IEnumerable
        Get
            Return _itemsSource
        End Get
    End Property

    Protected Sub SetItemsSource(itemsSource As IEnumerable)
        _itemsSource = itemsSource
        OnPropertyChanged(NameOf(ItemsSource))
    End Sub

    Public Property Current As Object
        Get
            Return _current
        End Get
        Set(value As Object)
            If Not Object.Equals(_current, value) Then
                _current = value
                OnPropertyChanged(NameOf(Current))
                RaiseEvent CurrentChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fügt der Tabelle einen Datensatz an und macht ihn zum aktuellen.
    ''' </summary>
    Public Overridable Function CreateNew() As Boolean Implements IMainViewModel.CreateNew
        Dim table As IDataTableObject = TryCast(ItemsSource, IDataTableObject)
        If table Is Nothing Then Return False
        Current = table.AddNew()
        Return Current IsNot Nothing
    End Function

    Public Overridable Function Save() As Boolean Implements IMainViewModel.Save
        Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
        If row Is Nothing Then Return False
        Return row.Save(False)
    End Function

    ''' <summary>
    ''' Verwirft die Änderungen am aktuellen Datensatz; ein neuer fällt dabei weg, und der erste
    ''' Datensatz der Liste wird der aktuelle.
    ''' </summary>
    Public Overridable Function Cancel() As Boolean Implements IMainViewModel.Cancel
        Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
        If row Is Nothing Then Return False
        Dim wasNew As Boolean = row.IsNew
        row.Cancel()
        If wasNew Then Current = FirstItem()
        Return True
    End Function

    ''' <summary>
    ''' Löscht den aktuellen Datensatz in der Datenbank; der erste verbleibende wird der aktuelle.
    ''' </summary>
    Public Overridable Function Delete() As Boolean Implements IMainViewModel.Delete
        Dim row As IDataRowObject = TryCast(Current, IDataRowObject)
        If row Is Nothing Then Return False
        If Not row.Delete() OrElse Not row.Save(False) Then Return False
        Current = FirstItem()
        Return True
    End Function

    ''' <summary>
    ''' Wartecursor bis die Oberfläche wieder frei ist.
    ''' </summary>
    Protected Sub SetBusyState()
        Ixtelix.Windows.Tools.UIServices.SetBusyState()
    End Sub

    ''' <summary>
    ''' Die Standardansicht von ItemsSource (die ein daran gebundenes Grid zeigt) zum Sortieren und
    ''' Filtern; erst beim ersten Zugriff geholt, so berühren Neu, Speichern, Abbrechen und Löschen
    ''' keinen WPF-Typ.
    ''' </summary>
    Public ReadOnly Property CollectionView As System.ComponentModel.ICollectionView
        Get
            If ItemsSource Is Nothing Then Return Nothing
            Return System.Windows.Data.CollectionViewSource.GetDefaultView(ItemsSource)
        End Get
    End Property

    Private Function FirstItem() As Object
        If ItemsSource Is Nothing Then Return Nothing
        For Each itm As Object In ItemsSource
            Return itm
        Next
        Return Nothing
    End Function

End Class
