''' <summary>
''' The strings of the dashboard parameter control (DashboardParametersControl.xaml), read from
''' DispositionStrings.resx like the generated members.
''' </summary>
Partial Public Class DispositionStrings

    ''' <summary>
    ''' Each property looks up the resource key spelled exactly like its own name through the shared
    ''' ResourceManager and resourceCulture of DispositionStrings; a key missing from
    ''' DispositionStrings.resx makes GetString return Nothing.
    ''' </summary>
    Public Shared ReadOnly Property Content() As String
        Get
            Return ResourceManager.GetString("Content", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The key string is checked only at run time, so a misspelled key still compiles and then
    ''' yields Nothing.
    ''' </summary>
    Public Shared ReadOnly Property Cruscotto() As String
        Get
            Return ResourceManager.GetString("Cruscotto", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property BubbleInfo() As String
        Get
            Return ResourceManager.GetString("BubbleInfo", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' When resourceCulture is Nothing, ResourceManager uses the current UI culture of the thread
    ''' and falls back to the neutral resources when that culture has no entry.
    ''' </summary>
    Public Shared ReadOnly Property CancellazioneColore() As String
        Get
            Return ResourceManager.GetString("CancellazioneColore", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CancellazioneFont() As String
        Get
            Return ResourceManager.GetString("CancellazioneFont", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CancellazioneStampante() As String
        Get
            Return ResourceManager.GetString("CancellazioneStampante", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Property name and key string are written separately, so renaming an entry means changing
    ''' both, or the caller and the lookup no longer agree.
    ''' </summary>
    Public Shared ReadOnly Property CaptionCalendarEndTime() As String
        Get
            Return ResourceManager.GetString("CaptionCalendarEndTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionCalendarStartTime() As String
        Get
            Return ResourceManager.GetString("CaptionCalendarStartTime", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionCurrentDayColor() As String
        Get
            Return ResourceManager.GetString("CaptionCurrentDayColor", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionDaysSplitting() As String
        Get
            Return ResourceManager.GetString("CaptionDaysSplitting", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionHourSplit() As String
        Get
            Return ResourceManager.GetString("CaptionHourSplit", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Every call does a new lookup; nothing is cached in these properties, so a changed
    ''' resourceCulture takes effect on the next read.
    ''' </summary>
    Public Shared ReadOnly Property CaptionRefreshRate() As String
        Get
            Return ResourceManager.GetString("CaptionRefreshRate", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionStandardPrinter() As String
        Get
            Return ResourceManager.GetString("CaptionStandardPrinter", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionTodoNotesColor() As String
        Get
            Return ResourceManager.GetString("CaptionTodoNotesColor", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property CaptionWeekendDayColor() As String
        Get
            Return ResourceManager.GetString("CaptionWeekendDayColor", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' Font is looked up under the key "Font" like the other properties; the name alone does not
    ''' tie it to any font type.
    ''' </summary>
    Public Shared ReadOnly Property Font() As String
        Get
            Return ResourceManager.GetString("Font", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImpostazioneFont() As String
        Get
            Return ResourceManager.GetString("ImpostazioneFont", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property ImpostazioneStampante() As String
        Get
            Return ResourceManager.GetString("ImpostazioneStampante", resourceCulture)
        End Get
    End Property

    Public Shared ReadOnly Property SceltaColore() As String
        Get
            Return ResourceManager.GetString("SceltaColore", resourceCulture)
        End Get
    End Property

    ''' <summary>
    ''' The last lookup follows the same rule: the key equals the property name, and Nothing comes
    ''' back when the entry is missing.
    ''' </summary>
    Public Shared ReadOnly Property WeekStartsAt() As String
        Get
            Return ResourceManager.GetString("WeekStartsAt", resourceCulture)
        End Get
    End Property

End Class
