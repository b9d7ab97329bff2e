' Code-behind for a WPF user control that shows up to ten address buttons in two named stack
' panels, FirstBtnsGroup and SecondBtnsGroup, which sit inside PartStackPanel. Each dependency
' property has a change callback that copies its value onto those named elements. Orientation,
' style and visibility changes then raise a matching bubbling routed event, so ancestors can react
' after the parts are updated. SelectDefAddressCommand attaches one control-level Click handler,
' which catches clicks bubbling up from any contained Button and runs the command with that
' button's Tag.
Imports System.Windows
Imports System.Windows.Controls


Partial Public Class DefaultAddressesControl
    Inherits UserControl

#Region " Constructors & Destructors"


#End Region

#Region " Dependency Properties & CLR Properties"

    ''' <summary>
    ''' The default Vertical is never pushed to the panels, because the callback runs only when the
    ''' value changes. Until a caller sets this property, the panels keep their own orientation.
    ''' </summary>
    Public Shared ReadOnly ButtonsOrientationProperty As DependencyProperty =
                                           DependencyProperty.Register(
                                             NameOf(ButtonsOrientation),
                                             GetType(Orientation),
                                             GetType(DefaultAddressesControl),
                                             New FrameworkPropertyMetadata(Orientation.Vertical,
                                                                           FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                           AddressOf OnButtonsOrientationChanged))
    Public Property ButtonsOrientation As Orientation
        Get
            Return CType(MyBase.GetValue(DefaultAddressesControl.ButtonsOrientationProperty), Orientation)
        End Get
        Set(value As Orientation)
            MyBase.SetValue(DefaultAddressesControl.ButtonsOrientationProperty, value)
        End Set
    End Property
    Private Shared Sub OnButtonsOrientationChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)

        ' Only a real change reaches the instance method, so the routed event below is not raised
        ' for a value that compares equal to the old one.
        If Not Equals(e.OldValue, e.NewValue) Then
            CType(source, DefaultAddressesControl).OnButtonsOrientationChanged()
        End If

    End Sub


    ''' <summary>
    ''' The default is Nothing. Setting the property back to Nothing after a style was applied
    ''' clears Style on all ten buttons.
    ''' </summary>
    Public Shared ReadOnly ButtonsStyleProperty As DependencyProperty =
                                           DependencyProperty.Register(
                                             NameOf(ButtonsStyle),
                                             GetType(Style),
                                             GetType(DefaultAddressesControl),
                                             New FrameworkPropertyMetadata(Nothing,
                                                                           FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                           AddressOf OnButtonsStyleChanged))
    Public Property ButtonsStyle As Style
        Get
            Return CType(MyBase.GetValue(DefaultAddressesControl.ButtonsStyleProperty), Style)
        End Get
        Set(value As Style)
            MyBase.SetValue(DefaultAddressesControl.ButtonsStyleProperty, value)
        End Set
    End Property
    Private Shared Sub OnButtonsStyleChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)

        If Not Equals(e.OldValue, e.NewValue) Then
            CType(source, DefaultAddressesControl).OnButtonsStyleChanged()
        End If

    End Sub


    ''' <summary>
    ''' As with the orientation, the Collapsed default is not applied to SecondBtnsGroup until the
    ''' value actually changes.
    ''' </summary>
    Public Shared ReadOnly SecondPartVisibilityProperty As DependencyProperty =
                                           DependencyProperty.Register(
                                             NameOf(SecondPartVisibility),
                                             GetType(Visibility),
                                             GetType(DefaultAddressesControl),
                                             New FrameworkPropertyMetadata(Visibility.Collapsed,
                                                                           FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                           AddressOf OnSecondPartVisibilityChanged))
    Public Property SecondPartVisibility As Visibility
        Get
            Return CType(MyBase.GetValue(DefaultAddressesControl.SecondPartVisibilityProperty), Visibility)
        End Get
        Set(value As Visibility)
            MyBase.SetValue(DefaultAddressesControl.SecondPartVisibilityProperty, value)
        End Set
    End Property
    Private Shared Sub OnSecondPartVisibilityChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)

        If Not Equals(e.OldValue, e.NewValue) Then
            CType(source, DefaultAddressesControl).OnSecondPartVisibilityChanged()
        End If

    End Sub


#End Region
#Region " Public & Friend Routed Events"


    ''' <summary>
    ''' Raised by OnButtonsOrientationChanged only after both groups and PartStackPanel are updated.
    ''' Bubbling lets any ancestor element handle it.
    ''' </summary>
    Public Shared ReadOnly ButtonsOrientationChangedEvent As RoutedEvent = _
         EventManager.RegisterRoutedEvent("ButtonsOrientationChanged", _
                                          RoutingStrategy.Bubble, _
                                          GetType(RoutedEventHandler), _
                                          GetType(DefaultAddressesControl))


    Public Custom Event ButtonsOrientationChanged As RoutedEventHandler
        AddHandler(Value As RoutedEventHandler)
            Me.AddHandler(ButtonsOrientationChangedEvent, Value)
        End AddHandler
        RemoveHandler(Value As RoutedEventHandler)
            Me.RemoveHandler(ButtonsOrientationChangedEvent, Value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            ' The custom RaiseEvent ignores sender. The routed args carry the event identity, and
            ' WPF sets the source when the event is raised on this control.
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event


    Public Shared ReadOnly ButtonsStyleChangedEvent As RoutedEvent = _
         EventManager.RegisterRoutedEvent("ButtonsStyleChanged", _
                                          RoutingStrategy.Bubble, _
                                          GetType(RoutedEventHandler), _
                                          GetType(DefaultAddressesControl))


    Public Custom Event ButtonsStyleChanged As RoutedEventHandler
        AddHandler(Value As RoutedEventHandler)
            Me.AddHandler(ButtonsStyleChangedEvent, Value)
        End AddHandler
        RemoveHandler(Value As RoutedEventHandler)
            Me.RemoveHandler(ButtonsStyleChangedEvent, Value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event


    Public Shared ReadOnly SecondPartVisibilityChangedEvent As RoutedEvent = _
         EventManager.RegisterRoutedEvent("SecondPartVisibilityChanged", _
                                          RoutingStrategy.Bubble, _
                                          GetType(RoutedEventHandler), _
                                          GetType(DefaultAddressesControl))


    Public Custom Event SecondPartVisibilityChanged As RoutedEventHandler
        AddHandler(Value As RoutedEventHandler)
            Me.AddHandler(SecondPartVisibilityChangedEvent, Value)
        End AddHandler
        RemoveHandler(Value As RoutedEventHandler)
            Me.RemoveHandler(SecondPartVisibilityChangedEvent, Value)
        End RemoveHandler
        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event


#End Region
#Region " Methods "

    ''' <summary>
    ''' The outer panel always takes the opposite orientation to the button groups. For example,
    ''' Horizontal buttons give two groups stacked vertically, which is two rows; Vertical buttons
    ''' give two columns side by side.
    ''' </summary>
    Protected Sub OnButtonsOrientationChanged()

        If ButtonsOrientation = Orientation.Horizontal Then
            PartStackPanel.Orientation = Orientation.Vertical
        Else
            PartStackPanel.Orientation = Orientation.Horizontal
        End If

        FirstBtnsGroup.Orientation = ButtonsOrientation
        SecondBtnsGroup.Orientation = ButtonsOrientation

        Dim e = New RoutedEventArgs(DefaultAddressesControl.ButtonsOrientationChangedEvent)
        Me.RaiseEvent(e)

    End Sub


    ''' <summary>
    ''' The same Style goes to the ten buttons by name. Any other button in the groups does not
    ''' receive it.
    ''' </summary>
    Protected Sub OnButtonsStyleChanged()

        btnDefAdr1.Style = ButtonsStyle
        btnDefAdr2.Style = ButtonsStyle
        btnDefAdr3.Style = ButtonsStyle
        btnDefAdr4.Style = ButtonsStyle
        btnDefAdr5.Style = ButtonsStyle
        btnDefAdr6.Style = ButtonsStyle
        btnDefAdr7.Style = ButtonsStyle
        btnDefAdr8.Style = ButtonsStyle
        btnDefAdr9.Style = ButtonsStyle
        btnDefAdr10.Style = ButtonsStyle

        Dim e = New RoutedEventArgs(DefaultAddressesControl.ButtonsStyleChangedEvent)
        Me.RaiseEvent(e)

    End Sub


    ''' <summary>
    ''' Only the second group's visibility is driven here. Nothing in this code hides
    ''' FirstBtnsGroup.
    ''' </summary>
    Protected Sub OnSecondPartVisibilityChanged()

        SecondBtnsGroup.Visibility = SecondPartVisibility

        Dim e = New RoutedEventArgs(DefaultAddressesControl.SecondPartVisibilityChangedEvent)
        Me.RaiseEvent(e)

    End Sub


#End Region


    ''' <summary>
    ''' Both size properties share one callback, so a change to either one rewrites Width and Height
    ''' on every child. The NaN default leaves WPF sizing automatic. For example, setting ItemWidth
    ''' to 80 while ItemHeight is still NaN gives each child Width 80 and Height NaN.
    ''' </summary>
    Public Shared ReadOnly ItemWidthProperty As DependencyProperty = DependencyProperty.Register(
        "ItemWidth", GetType(Double), GetType(DefaultAddressesControl), New PropertyMetadata(Double.NaN, AddressOf OnItemSizeChanged))
    Public Shared ReadOnly ItemHeightProperty As DependencyProperty = DependencyProperty.Register(
        "ItemHeight", GetType(Double), GetType(DefaultAddressesControl), New PropertyMetadata(Double.NaN, AddressOf OnItemSizeChanged))

    ''' <summary>
    ''' Breite jedes Adressknopfs.
    ''' </summary>
    Public Property ItemWidth As Double
        Get
            Return CDbl(GetValue(ItemWidthProperty))
        End Get
        Set(value As Double)
            SetValue(ItemWidthProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Höhe jedes Adressknopfs.
    ''' </summary>
    Public Property ItemHeight As Double
        Get
            Return CDbl(GetValue(ItemHeightProperty))
        End Get
        Set(value As Double)
            SetValue(ItemHeightProperty, value)
        End Set
    End Property

    Private Shared Sub OnItemSizeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As DefaultAddressesControl = CType(d, DefaultAddressesControl)
        ' Sizes are applied only to children present at the moment of the change. A button added
        ' later keeps its own size until one of the two properties changes again.
        For Each grp As StackPanel In {ctrl.FirstBtnsGroup, ctrl.SecondBtnsGroup}
            ' Each child must be a FrameworkElement, otherwise the loop's conversion throws.
            For Each btn As FrameworkElement In grp.Children
                btn.Width = ctrl.ItemWidth
                btn.Height = ctrl.ItemHeight
            Next
        Next
    End Sub

    ''' <summary>
    ''' The callback only wires up the Click handler. The command itself is read again on every
    ''' click, so replacing it needs no rewiring.
    ''' </summary>
    Public Shared ReadOnly SelectDefAddressCommandProperty As DependencyProperty = DependencyProperty.Register(
        "SelectDefAddressCommand", GetType(System.Windows.Input.ICommand), GetType(DefaultAddressesControl), New PropertyMetadata(Nothing, AddressOf OnSelectDefAddressCommandChanged))

    ''' <summary>
    ''' Runs when an address button is clicked, with the button's Tag (the address key) as parameter.
    ''' </summary>
    Public Property SelectDefAddressCommand As System.Windows.Input.ICommand
        Get
            Return CType(GetValue(SelectDefAddressCommandProperty), System.Windows.Input.ICommand)
        End Get
        Set(value As System.Windows.Input.ICommand)
            SetValue(SelectDefAddressCommandProperty, value)
        End Set
    End Property

    Private Shared Sub OnSelectDefAddressCommandChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim ctrl As DefaultAddressesControl = CType(d, DefaultAddressesControl)
        ' Removing before adding keeps exactly one handler attached however often the command
        ' changes. The new delegate matches the earlier one because both have the same target and
        ' method. Setting the command to Nothing leaves the handler attached, and the click
        ' handler then returns early.
        ctrl.RemoveHandler(Primitives.ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf ctrl.DefAdrButton_Click))
        ctrl.AddHandler(Primitives.ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf ctrl.DefAdrButton_Click))
    End Sub

    ''' <summary>
    ''' Clicks from any ButtonBase inside the control bubble up to this handler. OriginalSource, not
    ''' sender, identifies which button was pressed, because sender is the control itself.
    ''' </summary>
    Private Sub DefAdrButton_Click(sender As Object, e As RoutedEventArgs)
        Dim btn As Button = TryCast(e.OriginalSource, Button)
        ' Sources that are not a Button, such as other ButtonBase types, are ignored, as is every
        ' click when no command is set.
        If btn Is Nothing OrElse SelectDefAddressCommand Is Nothing Then Return
        ' The button's Tag is passed unchanged to both CanExecute and Execute. A button with no
        ' Tag passes Nothing, and the command decides whether that is accepted.
        If SelectDefAddressCommand.CanExecute(btn.Tag) Then SelectDefAddressCommand.Execute(btn.Tag)
    End Sub

End Class
