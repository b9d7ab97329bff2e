''' <summary>
''' Holds a UserMngmtManager and the LicWindow set that LicWindowHelper.CreateLicWindows builds
''' once, at construction, from this instance. AccessInfo reads its display name, command, sort
''' order and view-model name from a UIObject. It takes its window, menu name and manager from that
''' object's ParentWindow. AccessInfos is an observable list of these items.
''' </summary>
Public Class AccessInfoManager

#Region "Properties"

    Property Manager As UserMngmtManager

    ReadOnly Property LicWindows As IEnumerable(Of LicWindow)

#End Region

#Region "Constructor"

    Sub New(manager As UserMngmtManager)
        Me.Manager = manager
        ' Manager is assigned first, so it is already set on the instance handed to
        ' CreateLicWindows.
        _LicWindows = LicWindowHelper.CreateLicWindows(Me)
    End Sub

#End Region

End Class

Public Class AccessInfos
    Inherits ObjectModel.ObservableCollection(Of AccessInfo)

    Sub New()

    End Sub

End Class

Public Class AccessInfo

#Region "Properties"

    ReadOnly Property AccessInfoManager As AccessInfoManager

    ReadOnly Property UIObject As UIObject

    ReadOnly Property ParentWindow As LicWindow

    ReadOnly Property DisplayName As String
        Get
            Return UIObject.DisplayName
        End Get
    End Property

    ReadOnly Property MenuName As String
        Get
            Return ParentWindow?.MenuName
        End Get
    End Property

    ReadOnly Property Command As String
        Get
            Return UIObject.Command
        End Get
    End Property

    ReadOnly Property SortOrder As Integer
        Get
            Return UIObject.SortOrder
        End Get
    End Property

    ReadOnly Property ViewModelName As String
        Get
            Return UIObject.ViewModelName
        End Get
    End Property

#End Region

#Region "Constructor"

    Sub New(UiObj As UIObject)
        _UIObject = UiObj
        _ParentWindow = UiObj.ParentWindow
        ' The UIObject needs a ParentWindow at this point, because the manager is read straight
        ' from it.
        _AccessInfoManager = ParentWindow.AccessInfoManager
    End Sub

#End Region

End Class
