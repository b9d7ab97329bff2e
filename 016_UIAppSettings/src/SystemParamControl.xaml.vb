' Code-behind for a WPF control that edits one SystemParameter taken from its DataContext, working
' either on the current value or on the default value depending on BindDefaultValue. The
' properties button opens a folder picker, save-file dialog, printer dialog or font window, chosen
' by which dialog flag the parameter sets. The chosen result is written back to the matching
' current or Def member. The parameter is cached in a field that is cleared on every DataContext
' change, so Param re-reads it lazily. Changing BindDefaultValue raises a bubbling routed event,
' and focus handlers show the restore button only outside default mode.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports Api.AppSettings
Imports Ixtelix.Windows.Controls
Imports Ixtelix.Windows.Controls.FontSelector
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Dialogs

Partial Public Class SystemParamControl

#Region "DependencyProperty"

    ''' <summary>
    ''' Using a DependencyProperty as the backing store for <see cref="BindDefaultValue"/>.
    ''' </summary>
    Public Shared ReadOnly BindDefaultValueProperty As DependencyProperty =
         DependencyProperty.Register(NameOf(BindDefaultValue), GetType(Boolean), GetType(SystemParamControl),
                                     New FrameworkPropertyMetadata(False,
                                                                   FrameworkPropertyMetadataOptions.None,
                                                                   New PropertyChangedCallback(AddressOf OnBindDefaultValueChanged)))

    ''' <summary>
    ''' Changed-handler for <see cref="BindDefaultValueProperty"/>.
    ''' </summary>
    Private Shared Sub OnBindDefaultValueChanged(source As DependencyObject, e As DependencyPropertyChangedEventArgs)
        ' Skips setting a value equal to the old one, so BindDefaultValueChanged is raised only on
        ' a real change.
        If Object.Equals(e.OldValue, e.NewValue) Then
            Return
        End If

        ' The property is registered with SystemParamControl as owner, so the source is this
        ' control type; the instance method raises the routed event.
        DirectCast(source, SystemParamControl).OnBindDefaultValueChanged()

    End Sub 'OnBindDefaultValueChanged

#End Region 'DependencyProperty

#Region "Routed Event"

    ''' <summary>Identifies the <see cref="BindDefaultValueChanged"/> Routed Event.</summary>
    Public Shared ReadOnly BindDefaultValueChangedEvent As RoutedEvent =
        EventManager.RegisterRoutedEvent(NameOf(BindDefaultValueChanged),
                                         RoutingStrategy.Bubble,
                                         GetType(RoutedEventHandler),
                                         GetType(SystemParamControl))
#End Region 'Routed Event

    ''' <summary>
    ''' Cached result of casting DataContext; Nothing until first read, after a DataContext change,
    ''' or when the context is not a SystemParameter.
    ''' </summary>
    Private _param As SystemParameter

#Region "    Public Properties    "

    ''' <summary>
    ''' Casts DataContext lazily; if the context is not a SystemParameter, TryCast yields Nothing,
    ''' so the cast is retried on every access and every handler returns early.
    ''' </summary>
    Public ReadOnly Property Param As SystemParameter
        Get
            If _param Is Nothing Then
                _param = TryCast(Me.DataContext, SystemParameter)
            End If

            Return _param
        End Get

    End Property

    ''' <summary>
    ''' When True, every handler below reads and writes the Def members (DefValue, DefPath,
    ''' DefPrinterSettings, DefFontSettings) instead of the current ones.
    ''' </summary>
    Public Property BindDefaultValue As Boolean
        Get
            Return CBool(Me.GetValue(BindDefaultValueProperty))
        End Get

        Set(value As Boolean)
            Me.SetValue(BindDefaultValueProperty, value)
        End Set

    End Property

#End Region

#Region " Custom Events "

    Private Sub SystemParamControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        ' Drops the cache so the next Param access picks up the new context; without this the
        ' control would keep editing the previous parameter.
        _param = Nothing
    End Sub

    Private Sub btnProps_Click(sender As Object, e As RoutedEventArgs) Handles btnProps.Click
        If Param Is Nothing Then Return
        ' The dialog flags are tested in the order folder, file, printer, font, and only the first
        ' one that is set is handled.
        If Param.PathDialog Then
            Using oCfd As New CommonOpenFileDialog

                oCfd.Title = "Ordner wählen..."
                oCfd.EnsureFileExists = False
                oCfd.EnsurePathExists = True
                oCfd.IsFolderPicker = True

                Dim sPath As String
                If Me.BindDefaultValue Then
                    sPath = Param.DefPath
                Else
                    sPath = Param.Path
                End If

                ' An empty path or a folder that no longer exists falls back to the user's
                ' Personal (Documents) folder.
                If String.IsNullOrWhiteSpace(sPath) OrElse Not System.IO.Directory.Exists(sPath) Then
                    sPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                End If

                oCfd.InitialDirectory = sPath

                ' Any result other than Ok leaves the parameter untouched; with IsFolderPicker
                ' set, FileName holds the selected folder path.
                If oCfd.ShowDialog(UIHelper.GetWindow(Me)) <> CommonFileDialogResult.Ok Then Return
                If Me.BindDefaultValue Then
                    Param.DefValue = oCfd.FileName
                Else
                    Param.Value = oCfd.FileName
                End If

            End Using

        ElseIf Param.FileDialog Then

            Dim oSfd As New Microsoft.Win32.SaveFileDialog
            oSfd.Title = "Datei wählen..."

            Dim sPath As String
            If Me.BindDefaultValue Then
                sPath = Param.DefPath
            Else
                sPath = Param.Path
            End If

            ' Only the folder part must exist: for "C:\Data\out.csv" with C:\Data present, the
            ' dialog opens in C:\Data with "out.csv" prefilled; otherwise it opens in Documents
            ' with no name.
            If String.IsNullOrWhiteSpace(sPath) OrElse Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(sPath)) Then
                sPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                oSfd.InitialDirectory = sPath
            Else
                oSfd.InitialDirectory = System.IO.Path.GetDirectoryName(sPath)
                oSfd.FileName = System.IO.Path.GetFileName(sPath)
            End If

            ' ShowDialog returns a nullable Boolean, and only an explicit True stores the name;
            ' False or Nothing counts as cancel.
            Dim bResult As Boolean? = oSfd.ShowDialog()
            If bResult = True Then
                If Me.BindDefaultValue Then
                    Param.DefValue = oSfd.FileName
                Else
                    Param.Value = oSfd.FileName
                End If
            End If

        ElseIf Param.PrinterDialog Then

            ' The WinForms dialog starts from the stored settings, or from a new PrinterSettings
            ' when none are stored; cancelling returns without changing anything.
            Using olPrintDialog As New System.Windows.Forms.PrintDialog
                If Me.BindDefaultValue Then
                    If Param.DefPrinterSettings Is Nothing Then
                        olPrintDialog.PrinterSettings = New System.Drawing.Printing.PrinterSettings
                    Else
                        olPrintDialog.PrinterSettings = Param.DefPrinterSettings
                    End If
                    If olPrintDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Param.DefPrinterSettings = olPrintDialog.PrinterSettings
                    Else
                        Return
                    End If
                Else
                    If Param.PrinterSettings Is Nothing Then
                        olPrintDialog.PrinterSettings = New System.Drawing.Printing.PrinterSettings
                    Else
                        olPrintDialog.PrinterSettings = Param.PrinterSettings
                    End If
                    If olPrintDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Param.PrinterSettings = olPrintDialog.PrinterSettings
                    Else
                        Return
                    End If
                End If
            End Using

        ElseIf Param.FontDialog Then

            Dim bResult As Boolean?

            ' The font window is seeded with the stored font, or with
            ' SystemParameter.DefaultFontInfo when none is stored, and its Font is saved only on a
            ' True result.
            Dim olFontWindow = New ColorFontWindow(True, True, True)
            If Me.BindDefaultValue Then
                If Param.DefFontSettings Is Nothing Then
                    olFontWindow.Font = SystemParameter.DefaultFontInfo
                Else
                    olFontWindow.Font = Param.DefFontSettings
                End If
                bResult = olFontWindow.ShowDialog()

                If bResult = True Then
                    Param.DefFontSettings = olFontWindow.Font
                End If
            Else
                If Param.FontSettings Is Nothing Then
                    olFontWindow.Font = SystemParameter.DefaultFontInfo
                Else
                    olFontWindow.Font = Param.FontSettings
                End If

                bResult = olFontWindow.ShowDialog()

                If bResult = True Then
                    Param.FontSettings = olFontWindow.Font
                End If
            End If

        End If

    End Sub 'btnProps_Click

    ''' <summary>
    ''' The color is stored as an Int32 ARGB value, for example opaque red is 0xFFFF0000, that is
    ''' -65536. A missing or blank stored value leaves the dialog at its own starting color.
    ''' </summary>
    Private Sub btnColor_Click(sender As Object, e As RoutedEventArgs)
        If Param Is Nothing Then Return

        Using oColorDialog As System.Windows.Forms.ColorDialog = New System.Windows.Forms.ColorDialog

            If Me.BindDefaultValue Then
                If Not Param.DefValue Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Param.DefValue.ToString) Then
                    oColorDialog.Color = System.Drawing.Color.FromArgb(CInt(Param.DefValue))
                End If
            Else
                If Not Param.Value Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Param.Value.ToString) Then
                    oColorDialog.Color = System.Drawing.Color.FromArgb(CInt(Param.Value))
                End If
            End If

            If oColorDialog.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return

            ' The preview box is refreshed by copying the chosen A, R, G and B components into a
            ' WPF brush, because the WinForms and WPF Color types are distinct.
            Dim olBrush As New System.Windows.Media.SolidColorBrush()
            olBrush.Color = System.Windows.Media.Color.FromArgb(oColorDialog.Color.A, oColorDialog.Color.R, oColorDialog.Color.G, oColorDialog.Color.B)
            tbxColorPreview.Background = olBrush

            If Me.BindDefaultValue Then
                ' ToArgb packs the color into the same Int32 form that CInt reads back when the
                ' dialog is next opened.
                Param.DefValue = oColorDialog.Color.ToArgb
            Else
                Param.Value = oColorDialog.Color.ToArgb
            End If
        End Using
    End Sub 'btnColor_Click

    ''' <summary>
    ''' Clears the stored setting for whichever of color, font or printer mode applies; only color
    ''' mode also clears the preview, and other modes do nothing.
    ''' </summary>
    Private Sub BtnDeleteColor_Click(sender As Object, e As RoutedEventArgs)
        If Param Is Nothing Then Return

        If Param.ColorDialog Then
            If Me.BindDefaultValue Then
                Param.DefValue = Nothing
            Else
                Param.Value = Nothing
            End If
            tbxColorPreview.Background = Nothing
        ElseIf Param.FontDialog Then
            If Me.BindDefaultValue Then
                Param.DefFontSettings = Nothing
            Else
                Param.FontSettings = Nothing
            End If
        ElseIf Param.PrinterDialog Then
            If Me.BindDefaultValue Then
                Param.DefPrinterSettings = Nothing
            Else
                Param.PrinterSettings = Nothing
            End If
        End If
    End Sub

    Private Sub btnRestoreDefault_Click(sender As Object, e As RoutedEventArgs) Handles btnRestoreDefault.Click
        If Param Is Nothing Then Return

        ' The confirmation defaults to No, so only an explicit Yes calls RestoreValue on the
        ' parameter.
        If MessageBox.Show(AppSettingsStrings.MsgQuestionSureWhatToRestoreItCannotBeCanceled,
                           UIHelper.GetWindowTitle(Me),
                           MessageBoxButton.YesNo,
                           MessageBoxImage.Question,
                           MessageBoxResult.No) = MessageBoxResult.Yes Then
            Param.RestoreValue()
        End If
    End Sub

    ''' <summary>
    ''' GotFocus bubbles, so this also runs when a child element takes focus. The restore button is
    ''' shown only in value mode, and date parameters reset the picker's displayed month to today.
    ''' </summary>
    Private Sub SystemParamControl_GotFocus(sender As Object, e As RoutedEventArgs) Handles Me.GotFocus
        If Not Me.BindDefaultValue Then
            btnRestoreDefault.Visibility = Visibility.Visible
        End If
        If Param IsNot Nothing AndAlso Param.DateDialog Then
            dpValue.DisplayDate = DateTime.Today
        End If
    End Sub

    Private Sub SystemParamControl_LostFocus(sender As Object, e As RoutedEventArgs) Handles Me.LostFocus
        ' Hides the restore button again on leaving focus; in default mode its visibility is not
        ' touched here.
        If Not Me.BindDefaultValue Then
            btnRestoreDefault.Visibility = Visibility.Collapsed
        End If
    End Sub

#End Region

    ''' <summary>Raises the <see cref="BindDefaultValueChanged"/> routed event.</summary>
    Protected Overridable Sub OnBindDefaultValueChanged()
        ' Raises the event from this control, so it bubbles up to ancestors listening for
        ' BindDefaultValueChanged.
        Dim e As New RoutedEventArgs(BindDefaultValueChangedEvent)
        [RaiseEvent](e)
    End Sub


#Region " Public Events "

    ''' <summary>
    ''' Routes adding and removing handlers through the routed event system, so handlers attached in
    ''' XAML and in code both receive the bubbled event.
    ''' </summary>
    Public Custom Event BindDefaultValueChanged As RoutedEventHandler
        AddHandler(value As RoutedEventHandler)
            Me.AddHandler(BindDefaultValueChangedEvent, value)
        End AddHandler

        RemoveHandler(value As RoutedEventHandler)
            Me.RemoveHandler(BindDefaultValueChangedEvent, value)
        End RemoveHandler

        RaiseEvent(sender As Object, e As RoutedEventArgs)
            Me.RaiseEvent(e)
        End RaiseEvent
    End Event

#End Region

End Class 'SystemParamControl
