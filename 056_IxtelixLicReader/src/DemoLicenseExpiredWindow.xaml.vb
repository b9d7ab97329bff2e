' Lets the user replace the license at the path given to the constructor by choosing a .lic file
' and copying it over that path. The window closes with DialogResult True only after a successful
' copy. The Ok button closes it with False. The last folder used is kept in My.Settings for the
' next dialog. Window size and position are restored when the window is initialized and saved
' while it closes.
Imports System.ComponentModel
Imports System.Windows
Imports Ixtelix.Windows.Tools
Imports Microsoft.Win32

Public Class DemoLicenseExpiredWindow
    ''' <summary>
    ''' Target path that the chosen license file is copied over; it is set once by the constructor.
    ''' </summary>
    Private _openedLicensePath As String

#Region "Constructor"

    Public Sub New(ByVal filePath As String)

        Me._openedLicensePath = filePath
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region "Properties"

    Public ReadOnly Property OpenedLicensePath As String
        Get
            Return _openedLicensePath
        End Get
    End Property

#End Region

#Region "Window Interaction"

    Private Sub cmdOpenNewLicense_Click(sender As Object, e As RoutedEventArgs)
        ' Falls back to Documents unless the saved folder is non-blank and still exists on disk.
        Dim defaultDirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        Dim ofd As New OpenFileDialog
        Dim filePath As String = ""
        'Ponemos Foco en la última carpeta en el que se ha acudido.
        If Not String.IsNullOrWhiteSpace(My.Settings.LastOpenedLicensePath) AndAlso IO.Directory.Exists(My.Settings.LastOpenedLicensePath) Then
            defaultDirectory = My.Settings.LastOpenedLicensePath
        End If

        ofd.Title = LicReaderStrings.TitleOpenLicenseFile
        ofd.Filter = LicReaderStrings.ODlgFilterLicenseFile + " (*.lic)|*.lic" 'Added for only .lic files


        ofd.FilterIndex = 0
        ofd.DefaultExt = ".lic"
        ofd.CheckFileExists = True
        ofd.InitialDirectory = defaultDirectory
        ' ShowDialog returns a nullable Boolean, so this branch runs only when the result is True;
        ' a cancel gives False and does nothing.
        If Not ofd.ShowDialog = False Then
            filePath = ofd.FileName
            'Guardamos la última carpeta visitada para tenerla seleccionada la próxima vez.
            My.Settings.LastOpenedLicensePath = IO.Path.GetDirectoryName(filePath)
            My.Settings.Save()
            Try
                ' Overwrite is True, so any file already at the target path is replaced.
                IO.File.Copy(filePath, Me.OpenedLicensePath, True)
            Catch ex As Exception
                MessageBox.Show(ex.Message, LicReaderStrings.ErrLicenseCopyingFailed, MessageBoxButton.OK, MessageBoxImage.Error)
                ' The window stays open with no DialogResult, so the user can choose another file.
                Exit Sub
            End Try
            Me.DialogResult = True
            Me.Close()
        End If
    End Sub

    Private Sub cmdOk_Click(sender As Object, e As RoutedEventArgs)
        ' False tells the caller that no new license was installed.
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub ErrorMessageWindow_Initialized(sender As Object, e As EventArgs) Handles Me.Initialized
        WinStateSaver.Current.GetWindowSizeAndPosition(Me)
    End Sub

    Private Sub ErrorMessageWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        WinStateSaver.Current.SetWindowSizeAndPosition(Me)
    End Sub

#End Region


End Class
