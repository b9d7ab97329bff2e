Imports System.Windows
Imports Api
Imports UI.Common

Public Class LicensedWindow
    Inherits Window

    ''' <summary>
    ''' Used only as a guard in ApplyLicense, so licensing is applied only when the manager's
    ''' Application is an Api.Application.
    ''' </summary>
    Private ReadOnly Property App As Api.Application
        Get
            Return TryCast(LicensingManager?.Application, Api.Application)
        End Get
    End Property

    ''' <summary>
    ''' The registration wires up OnLicensingManagerChanged, so assigning a manager in code, in XAML
    ''' or through the data context handler below runs ApplyLicense.
    ''' </summary>
    Public Shared ReadOnly LicensingManagerProperty As DependencyProperty = DependencyProperty.Register _
        (
             "LicensingManager",
             GetType(Api.Licensing.LicensingManager),
             GetType(LicensedWindow), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None, New PropertyChangedCallback(AddressOf OnLicensingManagerChanged)))

    Public Property LicensingManager() As Api.Licensing.LicensingManager
        Get
            Return CType(GetValue(LicensingManagerProperty), Api.Licensing.LicensingManager)
        End Get
        Set(ByVal value As Api.Licensing.LicensingManager)
            SetValue(LicensingManagerProperty, value)
        End Set
    End Property
    Private Sub ApplyLicense()
        If App IsNot Nothing AndAlso LicensingManager IsNot Nothing AndAlso LicensingManager.IsLicensingActive Then
            Dim LicAccess As New Api.Licensing.LicenseModuleAccesses(LicensingManager, Nothing)
            Dim filter As New String("")
            Dim AllModules As IEnumerable(Of Api.AppSettings.SystemModule) = Nothing
            ' The app code decides which access flag marks a root module as included: AccessType
            ' for "3000" and AccessTypeInvoice for "4000".
            Select Case LicensingManager.LicReaderManager.License.APPCode
                Case "3000"

                    AllModules = LicensingManager.RootSysModules.Where(Function(elem) elem.AccessType = 0)

                Case "4000"

                    AllModules = LicensingManager.RootSysModules.Where(Function(elem) elem.AccessTypeInvoice = 0)
            End Select

            If AllModules.Count > 0 Then
                Dim filterStr As List(Of String) = New List(Of String)
                For i = 0 To AllModules.Count - 1
                    ' Builds one equality term per module, so for modules 5 and 7 the joined
                    ' filter reads "[ModuleNbr] = '5' OR [ModuleNbr] = '7'"; with no matching
                    ' modules the filter stays an empty string.
                    filterStr.Add(String.Format("[ModuleNbr] = '{0}'", AllModules(i).ModuleNbr))
                Next
                filter = String.Join(" OR ", filterStr)
            End If

            LicAccess.Filter = filter
            ' Requery reloads the access rows under the filter just set, before they are matched
            ' to controls.
            LicAccess.Requery()

            Dim licObj As New UIObject(New LicWindow With {.WinName = Me.GetType().Name}, Nothing, Me)
            ' Fills licObj with the window's child elements so the tree walk below can reach
            ' nested controls.
            LicWindowHelper.GetChildren(Me, licObj, Nothing)

            For Each licUIObj In UIObject.GetAllObjectsInTree(licObj)  ' get all objects in list (with children)
                Dim licModAcc = (From itm In LicAccess Where itm.UiIdentification = licUIObj.ObjId).
                                 OrderBy(Function(itm) itm.Access)

                ' A control with no access row stays visible but is disabled.
                If licModAcc.Count() = 0 Then
                    licUIObj.UIElement.Visibility = Visibility.Visible
                    licUIObj.UIElement.IsEnabled = False
                    Continue For
                Else
                    ' if access = 0 then controler enabled
                    ' if access = 2 then controler invisible
                    Dim lAcc = licModAcc.First()
                    ' Access values other than 0 and 2 leave the control's current state
                    ' untouched.
                    If lAcc.Access = 0 Then
                        licUIObj.UIElement.Visibility = Visibility.Visible
                        licUIObj.UIElement.IsEnabled = True
                    End If
                    If lAcc.Access = 2 Then
                        licUIObj.UIElement.Visibility = Visibility.Collapsed
                        licUIObj.UIElement.IsEnabled = False
                    End If
                End If
            Next

            LicAccess.Filter = Nothing
        End If
    End Sub

    Private Shared Sub OnLicensingManagerChanged _
        (source As DependencyObject, e As DependencyPropertyChangedEventArgs)

        ' Skips the work when the same manager is assigned again.
        If Not Object.Equals(e.OldValue, e.NewValue) Then
            CType(source, LicensedWindow).OnLicensingManagerChanged()
        End If
    End Sub

    Protected Sub OnLicensingManagerChanged()
        Dim args As New RoutedEventArgs(LicensingManagerChangedEvent)
        ' Licensing is applied before the event is raised, so handlers see controls that are
        ' already enabled, disabled or collapsed.
        ApplyLicense()
        RaiseEvent LicensingManagerChanged(Me, args)
    End Sub
    Public Shared ReadOnly LicensingManagerChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent _
            ("LicensingManagerChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(LicensedWindow))

    ''' <summary>
    ''' The custom event maps add, remove and raise onto the routed event system, so handlers
    ''' attached through AddHandler with LicensingManagerChangedEvent also fire.
    ''' </summary>
    Public Custom Event LicensingManagerChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(LicensingManagerChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(LicensingManagerChangedEvent, value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event
    Private Sub LicensedWindow_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' A manager is filled in only when none is set, so an explicitly assigned manager is never
        ' replaced from the data context.
        If LicensingManager Is Nothing Then
            ' Looks up a public property named "App" on the data context by reflection; a missing
            ' property or a value that is not an Application yields Nothing, and nothing changes.
            Dim contextApp = TryCast(DataContext?.GetType().GetProperty("App")?.GetValue(DataContext), Api.Application)
            If contextApp IsNot Nothing Then
                LicensingManager = contextApp.LicensingManager
            End If
        End If
    End Sub
End Class
