' Pairs a UMWindow with an observable list of IUMRow modules and exposes display strings for
' binding. The constructor subscribes to list changes, so adding or removing modules raises
' PropertyChanged for FullName and ModulesNames. Window must be set before FullName or ToString is
' read.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Text

Public Class ModuleToWin
    Implements INotifyPropertyChanged

    Private _moduleInfos As New ObservableCollection(Of IUMRow)()
    Private _Window As UMWindow
    Sub New()
        ' Subscribing here keeps both derived strings current for the object's whole lifetime.
        AddHandler ModuleInfos.CollectionChanged, AddressOf ModuleInfos_CollectionChanged
    End Sub

    ''' <summary>
    ''' Setting Window raises no change notification, so FullName updates only when the module list
    ''' changes.
    ''' </summary>
    Property Window As UMWindow
        Get
            Return _Window
        End Get
        Set(value As UMWindow)
            _Window = value
        End Set
    End Property

    ReadOnly Property FullName As String
        Get
            Return ToString()
        End Get
    End Property

    ReadOnly Property ModulesNames As String
        Get
            Dim sb As New StringBuilder()
            ' Returns Nothing, not an empty string, when there are no modules.
            If ModuleInfos.Count = 0 Then Return Nothing
            Dim kount As Integer = ModuleInfos.Count
            Dim cnt As Integer = 0
            For Each itm As IUMRow In ModuleInfos
                ' Rows (1, "A") and (2, "B") produce "1 - A , 2 - B", with the separator omitted
                ' after the last row.
                sb.Append($"{itm.UMRowNbr} - {itm.UMRowName}")
                cnt += 1
                If kount <> cnt Then
                    sb.Append(" , ")
                End If
            Next
            Return sb.ToString()
        End Get
    End Property

    ReadOnly Property ModuleInfos As ObservableCollection(Of IUMRow)
        Get
            Return _moduleInfos
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        ' Reads Window.WindowTitle directly, so Window must be assigned first.
        sb.Append(Window.WindowTitle)
        Return sb.ToString()
    End Function

    Private Sub ModuleInfos_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs)
        OnPropertyChanged("FullName")
        OnPropertyChanged("ModulesNames")
    End Sub
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
