Imports System.Windows.Controls

Namespace Devices

    ''' <summary>
    ''' Place of a connected device's display (e.g. the scale) on a screen. The device itself is not
    ''' driven here: the view shows the Content it is given.
    ''' </summary>
    Public Class DeviceView
        Inherits ContentControl
    End Class

End Namespace
