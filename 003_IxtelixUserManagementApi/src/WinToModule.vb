Imports System.Collections.ObjectModel

''' <summary>
''' A system module with the windows assigned to it (tblUMWindowsToModules); the other direction
''' of ModuleToWin. Shown in the module tree as "number - name".
''' </summary>
Public Class WinToModule

    Private _windowInfos As New ObservableCollection(Of UMWindow)()

    Property SystemModule As IUMRow

    ReadOnly Property WindowInfos As ObservableCollection(Of UMWindow)
        Get
            Return _windowInfos
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return $"{SystemModule.UMRowNbr} - {SystemModule.UMRowName}"
    End Function

End Class
