Imports System.ComponentModel
Imports System.Runtime.CompilerServices

''' <summary>
''' Basis der View-Models: meldet Änderungen der Eigenschaften und räumt beim Dispose auf.
''' </summary>
Public MustInherit Class ViewModelBase
    Implements INotifyPropertyChanged, INotifyPropertyChanging, IDisposable

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Protected Overridable Sub OnPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Protected Overridable Sub OnPropertyChanging(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Abgeleitete View-Models geben hier ihre Listen und Objekte frei.
    ''' </summary>
    Protected Overridable Sub OnDispose()
    End Sub

    Private _disposed As Boolean

    Public Sub Dispose() Implements IDisposable.Dispose
        If _disposed Then Return
        _disposed = True
        OnDispose()
    End Sub

End Class
