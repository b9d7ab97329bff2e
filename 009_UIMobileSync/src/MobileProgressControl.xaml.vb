' Shows the progress of a three-step mobile run (read, job, write), driven by DataContext changes.
' Each new MobileProgressInfo updates the icon and text for its step. Done and Fail results are
' also kept per device in progressItems, which appear in a list that scrolls to its newest entry.
' Setting DataContext to Nothing resets every step display and empties that history, so the
' history spans all updates in between.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports Api.MobileSync

''' <summary>
''' Interaction logic for MobileProgressControl.xaml
''' </summary>
Partial Public Class MobileProgressControl
    Inherits UserControl

#Region "Private Fields"

    ''' <summary>
    ''' Pack URIs into the UI.MobileSync assembly's resources, from which the bitmaps below are
    ''' built once per control and reused for every update.
    ''' </summary>
    Private ReadOnly WaitImgPath As String = "pack://application:,,,/UI.MobileSync;component/Resources/Images/wait.png"

    Private ReadOnly DoneImgPath As String = "pack://application:,,,/UI.MobileSync;component/Resources/Images/done.png"

    Private ReadOnly FailImgPath As String = "pack://application:,,,/UI.MobileSync;component/Resources/Images/failed.png"

    Private ReadOnly SkipImgPath As String = "pack://application:,,,/UI.MobileSync;component/Resources/Images/cancel.png"

    Private ReadOnly WaitImgSource As New BitmapImage(New Uri(WaitImgPath))

    Private ReadOnly DoneImgSource As New BitmapImage(New Uri(DoneImgPath))

    Private ReadOnly FailImgSource As New BitmapImage(New Uri(FailImgPath))

    Private ReadOnly SkipImgSource As New BitmapImage(New Uri(SkipImgPath))

    ''' <summary>
    ''' Per-device history with one entry per distinct DevName, cleared only when DataContext
    ''' becomes Nothing.
    ''' </summary>
    Private progressItems As New ObservableCollection(Of MobileProgress)
#End Region

#Region "Constructors"

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' WPF raises this only when the DataContext value changes, so each progress update has to
    ''' arrive as a different object.
    ''' </summary>
    Private Sub ProcessControl_DataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.DataContextChanged
        If DataContext IsNot Nothing Then
            ' CType throws if DataContext holds anything other than a MobileProgressInfo.
            Dim progInfo As MobileProgressInfo = CType(DataContext, MobileProgressInfo)
            ' Wait and Skip states only refresh the step display, and only finished outcomes go
            ' into the device history.
            If Object.Equals(progInfo.Image, ProgressImage.Done) OrElse Object.Equals(progInfo.Image, ProgressImage.Fail) Then
                ' Devices are matched by name: the first Done or Fail for a name adds an entry,
                ' and later ones overwrite that entry's status for their step.
                Dim DevProgress As MobileProgress = progressItems.Where(Function(itm As MobileProgress) itm.DeviceName = progInfo.DevName).FirstOrDefault
                If DevProgress Is Nothing Then
                    DevProgress = New MobileProgress With {.DeviceName = progInfo.DevName}
                    progressItems.Add(DevProgress)
                End If
                Select Case progInfo.Step
                    Case MobileStep.MobileRead
                        DevProgress.StatusStep1 = progInfo.Message
                    Case MobileStep.MobileJob
                        DevProgress.StatusStep2 = progInfo.Message
                    Case MobileStep.MobileWrite
                        DevProgress.StatusStep3 = progInfo.Message
                End Select
            End If

            ' A missing image or a blank message leaves the step's previous icon or text in place,
            ' so a Done with an empty Message changes the icon but keeps the earlier text.
            Dim bitImg As BitmapImage = ImageConveter(progInfo.Image)
            Select Case progInfo.Step
                Case MobileStep.MobileRead
                    If bitImg IsNot Nothing Then
                        imgFirstProcess.Source = bitImg
                    End If
                    If Not String.IsNullOrWhiteSpace(progInfo.Message) Then
                        txtFirstProcess.Text = progInfo.Message
                    End If
                Case MobileStep.MobileJob
                    If bitImg IsNot Nothing Then
                        imgSecondProcess.Source = bitImg
                    End If
                    If Not String.IsNullOrWhiteSpace(progInfo.Message) Then
                        txtSecondProcess.Text = progInfo.Message
                    End If
                Case MobileStep.MobileWrite
                    If bitImg IsNot Nothing Then
                        imgThirdProcess.Source = bitImg
                    End If
                    If Not String.IsNullOrWhiteSpace(progInfo.Message) Then
                        txtThirdProcess.Text = progInfo.Message
                    End If
            End Select
            If Not String.IsNullOrWhiteSpace(progInfo.ProgressText) Then
                txtBottomText.Text = progInfo.ProgressText
            End If

            ' The list stays hidden until the first device entry exists and then scrolls to the
            ' device added most recently.
            lvMobileProgress.ItemsSource = progressItems
            If progressItems.Count > 0 Then
                lvMobileProgress.ScrollIntoView(progressItems(progressItems.Count - 1))
                lvMobileProgress.Visibility = Windows.Visibility.Visible
            End If
        Else
            ' A Nothing DataContext blanks all step visuals, hides the list and empties the device
            ' history.
            imgFirstProcess.Source = Nothing
            imgSecondProcess.Source = Nothing
            imgThirdProcess.Source = Nothing
            txtFirstProcess.Text = String.Empty
            txtSecondProcess.Text = String.Empty
            txtThirdProcess.Text = String.Empty
            txtBottomText.Text = String.Empty
            lvMobileProgress.Visibility = Windows.Visibility.Collapsed
            progressItems.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Maps each state to its cached bitmap, and any other value yields Nothing, which the caller
    ''' treats as keeping the current image.
    ''' </summary>
    Private Function ImageConveter(ByVal img As ProgressImage) As BitmapImage
        Select Case img
            Case ProgressImage.Wait
                Return WaitImgSource
            Case ProgressImage.Done
                Return DoneImgSource
            Case ProgressImage.Fail
                Return FailImgSource
            Case ProgressImage.Skip
                Return SkipImgSource
        End Select
        Return Nothing
    End Function

#End Region

End Class
