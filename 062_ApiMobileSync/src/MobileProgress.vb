' Holds a device name, the current MobileStep and a status text for each of three steps, and
' notifies bound listeners when any of them is set. Each setter stores the value and then raises
' PropertyChanged with that property's name, even when the new value equals the old one.
Imports System.ComponentModel

Public Class MobileProgress
    Implements INotifyPropertyChanged
    Private _deviceName As String
    Private _statusStep1 As String
    Private _statusStep2 As String
    Private _statusStep3 As String
    Private _step As MobileStep

    Public Property DeviceName As String
        Get
            Return _deviceName
        End Get
        Set(value As String)
            _deviceName = value
            OnPropertyChanged("DeviceName")
        End Set
    End Property

    Public Property [Step] As MobileStep
        Get
            Return _step
        End Get
        Set(value As MobileStep)
            _step = value
            OnPropertyChanged("Step")
        End Set
    End Property

    Public Property StatusStep1 As String
        Get
            Return _statusStep1
        End Get
        Set(value As String)
            _statusStep1 = value
            OnPropertyChanged("StatusStep1")
        End Set
    End Property

    Public Property StatusStep2 As String
        Get
            Return _statusStep2
        End Get
        Set(value As String)
            _statusStep2 = value
            OnPropertyChanged("StatusStep2")
        End Set
    End Property

    Public Property StatusStep3 As String
        Get
            Return _statusStep3
        End Get
        Set(value As String)
            _statusStep3 = value
            OnPropertyChanged("StatusStep3")
        End Set
    End Property

    ''' <summary>
    ''' Property names are passed as literal strings, so renaming a property without updating its
    ''' string leaves listeners waiting on a name that never fires.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(propertyName As String)
        ' RaiseEvent does nothing when no handler is attached, so the setters also work before any
        ' binding exists.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
