Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The time header above the dashboard's timelines, from StartTime to EndTime.
''' </summary>
Public Class HeaderControl
    Inherits Control

    ''' <summary>
    ''' Both defaults are Date.Today, read once when the shared fields are initialized, so a header
    ''' left unset spans zero time on that day. Nothing here keeps StartTime at or before EndTime.
    ''' </summary>
    Public Shared ReadOnly StartTimeProperty As DependencyProperty = DependencyProperty.Register("StartTime", GetType(DateTime), GetType(HeaderControl), New FrameworkPropertyMetadata(Date.Today))
    Public Shared ReadOnly EndTimeProperty As DependencyProperty = DependencyProperty.Register("EndTime", GetType(DateTime), GetType(HeaderControl), New FrameworkPropertyMetadata(Date.Today))

    Public Property StartTime As DateTime
        Get
            ' CDate unboxes the stored DateTime; GetValue returns the registered default when no
            ' value was set.
            Return CDate(GetValue(StartTimeProperty))
        End Get
        Set(value As DateTime)
            SetValue(StartTimeProperty, value)
        End Set
    End Property

    Public Property EndTime As DateTime
        Get
            Return CDate(GetValue(EndTimeProperty))
        End Get
        Set(value As DateTime)
            SetValue(EndTimeProperty, value)
        End Set
    End Property
End Class
