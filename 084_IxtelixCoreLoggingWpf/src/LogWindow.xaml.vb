' Hosts two log views, ctrlSummary and ctrlFullLog, in one window and keeps them in step with the
' window's dependency properties. Entry lists, log file paths and print-button settings set on the
' window are pushed down to the child views by change callbacks. Path changes reported by a child
' are copied back up and raised again as the window's own bubbling routed events. The close button
' falls back to a resource named DefaultCloseButtonStyle when no style is given. The window is
' passed to WindowPosition on Initialized and again on Closing.
Imports Ixtelix.Core.Logging
Imports System.ComponentModel
Imports System.Windows

''' <summary>
''' Interaktionslogik für LogWindow.xaml
''' </summary>
Partial Public Class LogWindow

#Region " Constructor "

    ''' <summary>
    ''' InitializeComponent has to run before anything else, because it creates ctrlSummary,
    ''' ctrlFullLog and cmdClose, which every callback and handler below dereferences.
    ''' </summary>
    Public Sub New()

        'Dieser aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

#End Region

#Region " DependencyProperty ItemsSource "

    ''' <summary>
    ''' The default is Nothing, so ctrlSummary keeps its own items until a different list is
    ''' assigned. The callback is what pushes the value down, including values that arrive through
    ''' bindings or styles; those call SetValue and never run the CLR setter.
    ''' </summary>
    Public Shared ReadOnly ItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "ItemsSource", GetType(IEnumerable(Of ILogEntry)), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None,
                                      New PropertyChangedCallback(AddressOf OnItemsSourceChanged)))

    <Description("Liste mit Log-Einträgen, es sind nur Einträge erlaubt die die Schnittstelle ILogEntry implementieren.")>
    <Category("Common")>
    Public Property ItemsSource As IEnumerable(Of ILogEntry)
        Get
            Return DirectCast(Me.GetValue(ItemsSourceProperty), IEnumerable(Of ILogEntry))
        End Get
        Set(ByVal value As IEnumerable(Of ILogEntry))
            Me.SetValue(ItemsSourceProperty, value)
        End Set
    End Property

    Private Shared Sub OnItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' Returns early when the old and new values are the same object or are equal by
        ' Object.Equals, so the child list is not reassigned for a write that changes nothing.
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        ' The cast lets Nothing through, so clearing the window's list also clears ctrlSummary's
        ' list.
        CType(source, LogWindow).ctrlSummary.ItemsSource = CType(e.NewValue, IEnumerable(Of ILogEntry))
    End Sub

#End Region

#Region " DependencyProperty InfoText "

    ''' <summary>
    ''' There is no change callback and this class never forwards the text, so only bindings to
    ''' InfoText see it. BindsTwoWayByDefault makes those bindings two-way unless they name a mode.
    ''' </summary>
    Public Shared ReadOnly InfoTextProperty As DependencyProperty = DependencyProperty.Register(
        "InfoText", GetType(String), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    <Description("Info Text der oben Angezeigt werden soll.")>
    <Category("Common")>
    Public Property InfoText As String
        Get
            Return CType(Me.GetValue(InfoTextProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(InfoTextProperty, value)
        End Set
    End Property

#End Region

#Region " DependencyProperty ShowDetails "

    ''' <summary>
    ''' The default is False. Like InfoText, it has no callback and reaches the view only through
    ''' bindings.
    ''' </summary>
    Public Shared ReadOnly ShowDetailsProperty As DependencyProperty = DependencyProperty.Register(
        "ShowDetails", GetType(Boolean), GetType(LogWindow),
        New FrameworkPropertyMetadata(False,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

    <Description("Gibt an ob die Infozeile mit Datum, Loglevel und Nummer angezeigt werden sollen.")>
    <Category("Common")>
    Public Property ShowDetails As Boolean
        Get
            Return CType(Me.GetValue(ShowDetailsProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(ShowDetailsProperty, value)
        End Set
    End Property

#End Region

#Region " DependencyProperty LogFilePath "

    ''' <summary>
    ''' It binds two-way by default, so a bound source also receives the paths that ctrlSummary
    ''' reports through ctrlSummary_LogFilePathChanged.
    ''' </summary>
    Public Shared ReadOnly LogFilePathProperty As DependencyProperty = DependencyProperty.Register(
        "LogFilePath", GetType(String), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnLogFilePathChanged)))

    <Description("Pfad zu der Zusammenfassungs-Logdatei dessen Daten angezeigt werden.")>
    <Category("Common")>
    Public Property LogFilePath As String
        Get
            Return CType(Me.GetValue(LogFilePathProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(LogFilePathProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' A shared callback cannot reach instance members, so it casts the sender and defers to the
    ''' overridable instance method OnLogFilePathChanged, which subclasses can extend.
    ''' </summary>
    Private Shared Sub OnLogFilePathChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        CType(source, LogWindow).OnLogFilePathChanged()
    End Sub

#End Region

#Region " DependencyProperty FullLogFilePath "

    Public Shared ReadOnly FullLogFilePathProperty As DependencyProperty = DependencyProperty.Register(
        "FullLogFilePath", GetType(String), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnFullLogFilePathChanged)))

    <Description("Pfad zu der vollständigen Logdatei dessen Daten angezeigt werden.")>
    <Category("Common")>
    Public Property FullLogFilePath As String
        Get
            Return CType(Me.GetValue(FullLogFilePathProperty), String)
        End Get
        Set(ByVal value As String)
            Me.SetValue(FullLogFilePathProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' This mirrors OnLogFilePathChanged for the full log: the window is cast and the instance
    ''' method OnFullLogFilePathChanged does the work.
    ''' </summary>
    Private Shared Sub OnFullLogFilePathChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        CType(source, LogWindow).OnFullLogFilePathChanged()
    End Sub

#End Region

#Region " DependencyProperty FullLogItemsSource "

    Public Shared ReadOnly FullLogItemsSourceProperty As DependencyProperty = DependencyProperty.Register(
        "FullLogItemsSource", GetType(IEnumerable(Of ILogEntry)), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.None,
                                      New PropertyChangedCallback(AddressOf OnFullLogItemsSourceChanged)))

    Public Property FullLogItemsSource As IEnumerable(Of ILogEntry)
        Get
            Return DirectCast(Me.GetValue(FullLogItemsSourceProperty), IEnumerable(Of ILogEntry))
        End Get
        Set(ByVal value As IEnumerable(Of ILogEntry))
            Me.SetValue(FullLogItemsSourceProperty, value)
            ' The setter also assigns ctrlFullLog directly. Writes that come through bindings skip
            ' this setter, which is why OnFullLogItemsSourceChanged repeats the same assignment.
            ctrlFullLog.ItemsSource = value
        End Set
    End Property

    Private Shared Sub OnFullLogItemsSourceChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        ' Runs for every effective change, whether it comes from the setter or from a binding, and
        ' passes Nothing through so the view is cleared.
        CType(source, LogWindow).ctrlFullLog.ItemsSource = CType(e.NewValue, IEnumerable(Of ILogEntry))
    End Sub

#End Region

#Region " DependencyProperty PrintBtnStyle "

    Public Shared ReadOnly PrintBtnStyleProperty As DependencyProperty = DependencyProperty.Register(
        "PrintBtnStyle", GetType(Style), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnPrintBtnStyleChanged)))

    <Description("Ruft den von diesem Element beim Rendern verwendeten Stil ab oder legt ihn fest.")>
    <Category("Common")>
    Public Property PrintBtnStyle As Style
        Get
            Return DirectCast(Me.GetValue(PrintBtnStyleProperty), Style)
        End Get
        Set(ByVal value As Style)
            Me.SetValue(PrintBtnStyleProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' One window value drives both children, so the print button takes the same style in the
    ''' summary view and in the full-log view.
    ''' </summary>
    Private Shared Sub OnPrintBtnStyleChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        With CType(source, LogWindow)
            .ctrlSummary.PrintBtnStyle = CType(e.NewValue, Style)
            .ctrlFullLog.PrintBtnStyle = CType(e.NewValue, Style)
        End With
    End Sub

#End Region

#Region " DependencyProperty PrintBtnIsEnabled "

    ''' <summary>
    ''' The default is True. WPF does not call the change callback for a default value, so the
    ''' children keep their own initial state until the window value changes. For example, setting
    ''' it to False then disables the print button in both views.
    ''' </summary>
    Public Shared ReadOnly PrintBtnIsEnabledProperty As DependencyProperty = DependencyProperty.Register(
        "PrintBtnIsEnabled", GetType(Boolean), GetType(LogWindow),
        New FrameworkPropertyMetadata(True,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnPrintBtnIsEnabledChanged)))

    <Description("Gibt an ob der Button aktiv ist oder nicht.")>
    <Category("Common")>
    Public Property PrintBtnIsEnabled As Boolean
        Get
            Return CType(Me.GetValue(PrintBtnIsEnabledProperty), Boolean)
        End Get
        Set(ByVal value As Boolean)
            Me.SetValue(PrintBtnIsEnabledProperty, value)
        End Set
    End Property

    Private Shared Sub OnPrintBtnIsEnabledChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        With CType(source, LogWindow)
            .ctrlSummary.PrintBtnIsEnabled = CType(e.NewValue, Boolean)
            .ctrlFullLog.PrintBtnIsEnabled = CType(e.NewValue, Boolean)
        End With
    End Sub

#End Region

#Region " DependencyProperty PrintBtnVisibility "

    ''' <summary>
    ''' Setting Collapsed hides the print button in both views. Setting Visible afterwards shows
    ''' both again, because each real change passes the guard.
    ''' </summary>
    Public Shared ReadOnly PrintBtnVisibilityProperty As DependencyProperty = DependencyProperty.Register(
        "PrintBtnVisibility", GetType(Visibility), GetType(LogWindow),
        New FrameworkPropertyMetadata(Visibility.Visible,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnPrintBtnVisibilityChanged)))

    <Description("Ruft die Sichtbarkeit der Benutzeroberfläche des Print Buttons ab oder legt Sie fest.")>
    <Category("Common")>
    Public Property PrintBtnVisibility As Visibility
        Get
            Return CType(Me.GetValue(PrintBtnVisibilityProperty), Visibility)
        End Get
        Set(ByVal value As Visibility)
            Me.SetValue(PrintBtnVisibilityProperty, value)
        End Set
    End Property

    Private Shared Sub OnPrintBtnVisibilityChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        With CType(source, LogWindow)
            .ctrlSummary.PrintBtnVisibility = CType(e.NewValue, Visibility)
            .ctrlFullLog.PrintBtnVisibility = CType(e.NewValue, Visibility)
        End With
    End Sub

#End Region

#Region " DependencyProperty CloseBtnStyle "

    Public Shared ReadOnly CloseBtnStyleProperty As DependencyProperty = DependencyProperty.Register(
        "CloseBtnStyle", GetType(Style), GetType(LogWindow),
        New FrameworkPropertyMetadata(Nothing,
                                      FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                      New PropertyChangedCallback(AddressOf OnCloseBtnStyleChanged)))

    <Description("Ruft den von diesem Element beim Rendern verwendeten Stil ab oder legt ihn fest.")>
    <Category("Common")>
    Public Property CloseBtnStyle As Style
        Get
            Return DirectCast(Me.GetValue(CloseBtnStyleProperty), Style)
        End Get
        Set(ByVal value As Style)
            Me.SetValue(CloseBtnStyleProperty, value)
        End Set
    End Property

    Private Shared Sub OnCloseBtnStyleChanged(ByVal source As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        If Object.Equals(e.OldValue, e.NewValue) Then Exit Sub
        With CType(source, LogWindow)
            ' The given style is applied to cmdClose first. The named default is looked up only
            ' when that style is Nothing.
            .cmdClose.Style = CType(e.NewValue, Style)
            'Try to find the default style and set it
            If .cmdClose.Style Is Nothing Then
                Try
                    ' FindResource searches this element, then its ancestors and the application
                    ' resources. It throws ResourceReferenceKeyNotFoundException when the key is
                    ' absent, and the Catch below absorbs that. TryCast drops a resource that is
                    ' not a Style.
                    Dim returnStyle As Style = TryCast(.FindResource("DefaultCloseButtonStyle"), Style)
                    If returnStyle IsNot Nothing Then
                        ' Only cmdClose receives the fallback. CloseBtnStyle itself stays Nothing,
                        ' so reading the property does not reveal which style is on the button.
                        .cmdClose.Style = returnStyle
                    End If
                Catch ex As ResourceReferenceKeyNotFoundException
                    'If not found the style stays Nothing
                End Try
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Loaded runs once the element tree and its resources are in place. If no style was set, the
    ''' default is written into the property itself, which fires OnCloseBtnStyleChanged and applies
    ''' it to cmdClose. TryFindResource returns Nothing for a missing key, which leaves the property
    ''' at its default without running the callback.
    ''' </summary>
    Private Sub LogWindow_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If CloseBtnStyle Is Nothing Then
            CloseBtnStyle = DirectCast(TryFindResource("DefaultCloseButtonStyle"), Style)
        End If
    End Sub

    ''' <summary>
    ''' Copies a path reported by ctrlSummary into LogFilePath. That runs OnLogFilePathChanged,
    ''' which writes the same path back into ctrlSummary and raises LogFilePathChanged on the
    ''' window. If the child reports that path again, the window value does not change, and the
    ''' round trip ends.
    ''' </summary>
    Private Sub ctrlSummary_LogFilePathChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctrlSummary.LogFilePathChanged
        ' Reacts only when the sender is ctrlSummary itself.
        If sender Is ctrlSummary Then
            Me.LogFilePath = ctrlSummary.LogFilePath
        End If
    End Sub

    Private Sub ctrlFullLog_LogFilePathChanged(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles ctrlFullLog.LogFilePathChanged
        ' This is the same copy for the full log: a path reported by ctrlFullLog becomes
        ' FullLogFilePath, and OnFullLogFilePathChanged then writes it back and raises
        ' FullLogFilePathChanged.
        If sender Is ctrlFullLog Then
            Me.FullLogFilePath = ctrlFullLog.LogFilePath
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles cmdClose.Click
        ' Close raises Closing first, and the handler for Closing passes the window to
        ' SaveToSettings.
        Me.Close()
    End Sub

#Region " RoutedEvent LogFilePathChanged "

    ''' <summary>
    ''' The new path is pushed into ctrlSummary before the event is raised, so handlers of
    ''' LogFilePathChanged already find the child updated. An override that skips the base call
    ''' loses both steps.
    ''' </summary>
    Protected Overridable Sub OnLogFilePathChanged()
        Me.ctrlSummary.LogFilePath = Me.LogFilePath
        Dim newEventArgs As New RoutedEventArgs(LogFilePathChangedEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Bubble routing lets any ancestor element listen for path changes without holding a reference
    ''' to this window. Handlers receive plain RoutedEventArgs, so they read the new path from
    ''' LogFilePath.
    ''' </summary>
    Public Shared ReadOnly LogFilePathChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("LogFilePathChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(LogWindow))

    ''' <summary>
    ''' Maps the CLR event onto the UIElement routed handler store, so both Handles clauses and
    ''' AddHandler in code attach to LogFilePathChangedEvent.
    ''' </summary>
    Public Custom Event LogFilePathChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(LogFilePathChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(LogFilePathChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            ' The sender argument is ignored. The routed args carry the event identity, and the
            ' window becomes the source when it raises them.
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

#End Region

#Region " RoutedEvent FullLogFilePathChanged "

    ''' <summary>
    ''' Like OnLogFilePathChanged, this updates ctrlFullLog before raising the event, so listeners
    ''' already find the child on the new path.
    ''' </summary>
    Protected Overridable Sub OnFullLogFilePathChanged()
        Me.ctrlFullLog.LogFilePath = Me.FullLogFilePath
        Dim newEventArgs As New RoutedEventArgs(FullLogFilePathChangedEvent)
        Me.RaiseEvent(newEventArgs)
    End Sub

    ''' <summary>
    ''' Same routing as LogFilePathChangedEvent, so ancestors can tell full-log path changes apart
    ''' from summary path changes by the event they listen to.
    ''' </summary>
    Public Shared ReadOnly FullLogFilePathChangedEvent As RoutedEvent = EventManager.RegisterRoutedEvent("FullLogFilePathChanged", RoutingStrategy.Bubble, GetType(RoutedEventHandler), GetType(LogWindow))

    Public Custom Event FullLogFilePathChanged As RoutedEventHandler
        AddHandler(ByVal value As RoutedEventHandler)
            Me.AddHandler(FullLogFilePathChangedEvent, value)
        End AddHandler
        RemoveHandler(ByVal value As RoutedEventHandler)
            Me.RemoveHandler(FullLogFilePathChangedEvent, value)
        End RemoveHandler
        RaiseEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)
            ' As with LogFilePathChanged, the sender is ignored and the args are raised on this
            ' window.
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

#End Region

    Private Sub LogWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        ' Initialized fires before Loaded and before the window is shown, so whatever
        ' LoadFromSettings sets on the window is in place before its first layout.
        Ixtelix.Core.Settings.WindowPosition.LoadFromSettings(Me)
    End Sub

    Private Sub LogWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Closing fires while the window still exists and its placement can still be read. The
        ' save runs even if another Closing handler cancels the close.
        Ixtelix.Core.Settings.WindowPosition.SaveToSettings(Me)
    End Sub

End Class
