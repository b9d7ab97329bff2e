' Defines the step and icon enums and a ProgressInfo subclass that adds a step, an image and a
' device name to the base progress data. Unlike MobileProgress, its setters raise PropertyChanged
' only when the value actually changes.
Imports Ixtelix.Tasks

Public Enum MobileStep
    None
    Step1
    Step2
    Step3
    ' 009's names of the three rows of the progress (MobileProgressControl).
    MobileRead = Step1
    ''' <summary>
    ''' Each alias shares its value with the matching StepN, so MobileJob and Step2 compare equal.
    ''' </summary>
    MobileJob = Step2
    MobileWrite = Step3
End Enum
Public Enum ProgressImage
    None
    Wait
    Done
    Fail
    Skip
End Enum
Public Class MobileProgressInfo
    Inherits ProgressInfo

    Private _step As MobileStep
    Private _img As ProgressImage
    Private _devName As String
    Public Property [Step] As MobileStep
        Get
            Return _step
        End Get
        Set(value As MobileStep)
            If _step <> value Then
                _step = value
                OnPropertyChanged("Step")
            End If
        End Set
    End Property

    Public Property Image As ProgressImage
        Get
            Return _img
        End Get
        Set(value As ProgressImage)
            If _img <> value Then
                _img = value
                OnPropertyChanged("Image")
            End If
        End Set
    End Property

    Public Property DevName As String
        Get
            Return _devName
        End Get
        Set(value As String)

            ' String.Equals treats Nothing and "" as different, so setting "" over Nothing still
            ' raises DevName.
            If String.Equals(_devName, value) = False Then
                _devName = value
                OnPropertyChanged("DevName")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Fields are assigned directly here, so construction raises no PropertyChanged; the defaults
    ''' give step None, image Wait and an empty device name.
    ''' </summary>
    Public Sub New(Optional [step] As MobileStep = MobileStep.None, Optional img As ProgressImage = ProgressImage.Wait, Optional txt As String = "", Optional btmTxt As String = "", Optional devName As String = "")
        MyBase.New(txt, -1, btmTxt, -1, -1, False, False)
        _step = [step]
        _img = img
        _devName = devName
    End Sub

End Class
