' Menu strip whose buttons run menu entries by name, are shown or hidden by license, and can be
' dragged out with a floating popup that follows the mouse. On load, ApplyLicense reads module
' access records and sets each tagged button's visibility and enabled state, then hides separators
' that have no visible buttons after them. Pressing the mouse on a button or separator text
' records the element and position. A later move past a small threshold opens the popup and starts
' a copy drag, and QueryContinueDrag keeps that popup open while the drag runs.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Public Class MenuControl

#Region "Declarations"

    ''' <summary>
    ''' Element under the last left press inside spMenu. Any value other than Nothing means a drag
    ''' may start on the next move.
    ''' </summary>
    Private dragedElement As FrameworkElement
    ''' <summary>
    ''' Press position relative to this control, used as the origin for the drag threshold.
    ''' </summary>
    Private LastMousePos As Point
    Private currentMousePos As Point
    Private DragPopUp As New Ixtelix.Windows.Controls.RowDragDropPopup
    Private PlacementRec As New Rect()


#End Region

    Protected Overrides Sub OnInitialized(e As EventArgs)
        AddVisualChild(DragPopUp)        '// Warning!!! You need to call AddVisualChild(popup) else the popup's event 
        DragPopUp.imgPopUP.Source = New BitmapImage(New Uri("/Resources/TopRibbonControl/AddFav.Png", UriKind.Relative))
        DragPopUp.tbPopup.FontWeight = FontWeights.Normal
        ' Mouse placement makes the popup appear at the pointer during a drag.
        DragPopUp.Placement = PlacementMode.Mouse
        MyBase.OnInitialized(e)
    End Sub

    Private Sub MenuControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' When licensing is inactive outside the designer, these two buttons stay collapsed.
        ' ApplyLicense below then changes nothing, because it only acts when licensing is active.
        If Not ComponentModel.DesignerProperties.GetIsInDesignMode(Me) AndAlso
           MainApp.Instance IsNot Nothing AndAlso Not MainApp.Instance.Application.LicensingManager.IsLicensingActive Then
            btnBenutzer.Visibility = Visibility.Collapsed
            btnCommandDefinitionWindow.Visibility = Visibility.Collapsed
        End If
        ApplyLicense()
    End Sub

    ''' <summary>A click on a button opens its window or runs its action (MainApp.MenuWindows, MenuActions).</summary>
    Private Sub MenuButton_Click(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(e.OriginalSource, Button)
        ' The clicked button's Name is the key MainApp uses to pick the action.
        If btn IsNot Nothing Then MainApp.Instance.RunMenuItem(btn.Name)
    End Sub

    Public Sub ApplyLicense()
        ' Does nothing unless the DataContext is a MainApp.
        Dim app = TryCast(DataContext, MainApp)
        If app IsNot Nothing Then
            Dim licenseManager = app.Application.LicensingManager
            If licenseManager.IsLicensingActive Then
                Dim licenseFilter As String = ""

                Dim modulesForAcces As IEnumerable(Of Api.AppSettings.SystemModule) = Nothing
                Select Case licenseManager.LicReaderManager.License.APPCode
                    Case "3000"
                        modulesForAcces = licenseManager.RootSysModules.Where(Function(elem) elem.AccessType = Api.AppSettings.AccessType.TableAccess)
                    Case "4000"
                        modulesForAcces = licenseManager.RootSysModules.Where(Function(elem) elem.AccessTypeInvoice = Api.AppSettings.AccessType.TableAccess)
                End Select

                Dim licenseFilters As New List(Of String)
                For i As Integer = 0 To modulesForAcces.Count - 1
                    ' Single quotes are doubled so each module number stays inside its quoted
                    ' literal. Modules 5 and 7 give "[ModuleNbr] = '5' OR [ModuleNbr] = '7'" after
                    ' the join.
                    licenseFilters.Add(String.Format("[ModuleNbr] = '{0}'", Replace(CStr(modulesForAcces(i).ModuleNbr), "'", "''")))
                Next

                licenseFilter = String.Join(" OR ", licenseFilters)
                Dim license As New Api.Licensing.LicenseModuleAccesses(licenseManager, Nothing) With {.Filter = licenseFilter}
                license.Requery()

                For Each btn As Button In spMenu.Children.OfType(Of Button)()
                    If btn.Name <> "btnlicensingTest" Then
                        If btn.Tag IsNot Nothing Then
                            ' Tagged buttons start disabled and are only enabled by a matching
                            ' record whose lowest Access is 0.
                            btn.IsEnabled = False
                            ' Records are matched on the button's Tag and sorted by Access, so the
                            ' smallest value decides when several match.
                            Dim licenses = license.Where(Function(lic) lic.UiIdentification = btn.Tag.ToString()).OrderBy(Function(lic) lic.Access)
                            If licenses.Count <> 0 Then
                                Dim lic = licenses.First
                                If lic.Access = 0 Then
                                    btn.Visibility = Visibility.Visible
                                    btn.IsEnabled = True
                                End If
                                ' Access 2 collapses the button; other values leave it disabled
                                ' with its visibility unchanged.
                                If lic.Access = 2 Then
                                    btn.Visibility = Visibility.Collapsed
                                End If
                            End If
                        Else
                            ' Buttons without a Tag are always disabled while licensing is active.
                            btn.IsEnabled = False
                        End If
                    End If
                Next

                'Seperartor hide
                For Each seperator As TextBlock In spMenu.Children.OfType(Of TextBlock)
                    ' Scanning starts at the child right after this separator.
                    Dim sepIndex As Integer = spMenu.Children.IndexOf(seperator) + 1
                    seperator.Visibility = Visibility.Collapsed
                    ' A separator stays visible only if a visible button comes before the next
                    ' TextBlock. For example, with TextBlock, collapsed Button, TextBlock, the
                    ' first separator stays collapsed.
                    For i = sepIndex To spMenu.Children.Count - 1
                        If TypeOf (spMenu.Children(i)) Is TextBlock Then
                            seperator.Visibility = Visibility.Collapsed
                            Exit For
                        ElseIf CType(spMenu.Children(i), Button).Visibility = Visibility.Visible Then
                            seperator.Visibility = Visibility.Visible
                            Exit For
                        End If
                    Next
                Next
            End If
        End If
    End Sub

#Region "Drag and drop"

    Private Sub spMenu_PreviewMouseLeftButtonDown(sender As Object, e As MouseEventArgs) Handles spMenu.PreviewMouseLeftButtonDown
        ' Only TextBlock or Button sources can start a drag; presses elsewhere keep any earlier
        ' element.
        Dim grid As Object = TryCast(e.Source, TextBlock)
        If grid Is Nothing Then
            grid = TryCast(e.Source, Button)
        End If

        If grid IsNot Nothing Then
            dragedElement = DirectCast(grid, FrameworkElement)
            LastMousePos = e.GetPosition(Me)
        End If
    End Sub

    ''' <summary>
    ''' Handled on spMenu and on the control itself so moves are seen wherever the pointer is.
    ''' </summary>
    Private Sub spMenu_MouseMove(sender As Object, e As MouseEventArgs) Handles spMenu.MouseMove, spMenu.PreviewMouseMove, Me.MouseMove
        If dragedElement IsNot Nothing Then
            currentMousePos = e.GetPosition(Me)
            If e.LeftButton = MouseButtonState.Pressed Then
                ' A drag starts once the pointer moves more than 5 units on either axis. A press
                ' at (10,10) followed by a move to (16,10) gives 6, which starts it.
                If (Math.Abs(currentMousePos.X - LastMousePos.X) > 5.0 OrElse
                   Math.Abs(currentMousePos.Y - LastMousePos.Y) > 5.0) Then
                    Dim itm = TryCast(dragedElement, TextBlock)
                    Dim btn = TryCast(dragedElement, Button)
                    DragPopUp.IsOpen = True
                    DragPopUp.tbPopup.ClearValue(TextBlock.TextProperty)
                    ' The popup shows the separator's text, or otherwise the button's content.
                    DragPopUp.tbPopup.Text = If(itm Is Nothing, btn?.Content.ToString(), itm.Text)
                    DragDrop.DoDragDrop(Me, dragedElement, DragDropEffects.Copy)
                End If
            Else
                ' Releasing the button without enough movement clears the pending drag and closes
                ' the popup.
                ResetDrag()
            End If
        End If
    End Sub

    Private Sub ResetDrag()
        dragedElement = Nothing
        DragPopUp.IsOpen = False
    End Sub

    Private Sub MenuControl_QueryContinueDrag(sender As Object, e As QueryContinueDragEventArgs) Handles Me.QueryContinueDrag
        ' Runs repeatedly during DoDragDrop, clearing and setting IsOpen again so the popup stays
        ' open while the drag lasts.
        DragPopUp.ClearValue(Popup.IsOpenProperty)
        DragPopUp.IsOpen = True
    End Sub

#End Region

End Class
