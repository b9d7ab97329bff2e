' Bridges the core logging types to this assembly. ToDBLogLevel is visible only within the
' assembly and translates a core LogLevel into DBLogLevel through one explicit case per level.
' Every TraceOrWarningFormat overload checks the logger and builds the text with String.Format,
' with or without an IFormatProvider. It then hands that text to TraceOrWarning, which picks
' Warning or Trace by the flag. No state is kept between calls.
Imports Ixtelix.Core.Logging

''' <summary>
''' Routes one message to either Trace or Warning on the given logger. The members are extensions
''' of the logger and of the core log level.
''' </summary>
Public Module LogExtensions

    ''' <summary>
    ''' Levels are matched by name, case by case, so the result does not depend on the numeric
    ''' values of either enum.
    ''' </summary>
    <Extension()>
    Friend Function ToDBLogLevel(ByVal logLevel As Ixtelix.Core.Logging.LogLevel) As DBLogLevel

        Select Case logLevel
            Case LogLevel.Trace
                Return DBLogLevel.Trace
            Case LogLevel.Info
                Return DBLogLevel.Info
            Case LogLevel.Warning
                Return DBLogLevel.Warning
            Case LogLevel.Error
                Return DBLogLevel.Error
            Case LogLevel.Fatal
                Return DBLogLevel.Fatal
            Case LogLevel.Debug
                Return DBLogLevel.Debug
            ' Any value no case names lands here, such as an integer cast to LogLevel. No input
            ' ever yields DBLogLevel.None.
            Case Else
                Throw New InvalidOperationException($"Der LogLevel ""{logLevel.ToString}"" kann icht in den DB-LogLevel umgewandelt werden.")

        End Select

    End Function


    ''' <summary>
    ''' The text goes to the logger unchanged, so empty or null text is passed on as it is.
    ''' </summary>
    <Extension()>
    Public Sub TraceOrWarning(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal text As String)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        ' For example, TraceOrWarning(logger, True, "x") calls logger.Warning("x"), and False
        ' would call logger.Trace("x").
        If isWarning Then

            logger.Warning(text)

        Else

            logger.Trace(text)

        End If
    End Sub

#Region "AppendFormat"

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal format As String, ByVal arg0 As Object)

        ' Checking here means a null logger is reported before String.Format runs, so a
        ' FormatException from a bad format cannot hide it.
        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        ' The text is formatted before the level is chosen. For example, format "{0} rows" with
        ' arg0 5 and isWarning False gives Trace("5 rows").
        TraceOrWarning(logger, isWarning, String.Format(format, arg0))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        TraceOrWarning(logger, isWarning, String.Format(format, arg0, arg1))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        TraceOrWarning(logger, isWarning, String.Format(format, arg0, arg1, arg2))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        ' The provider controls culture-dependent formatting. For example, with a German culture,
        ' "{0}" and 1.5 give "1,5" instead of "1.5".
        TraceOrWarning(logger, isWarning, String.Format(provider, format, arg0))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        TraceOrWarning(logger, isWarning, String.Format(provider, format, arg0, arg1))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        TraceOrWarning(logger, isWarning, String.Format(provider, format, arg0, arg1, arg2))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal format As String, ByVal ParamArray args() As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        ' The args array is passed to String.Format as it is, so a null array makes String.Format
        ' throw ArgumentNullException.
        TraceOrWarning(logger, isWarning, String.Format(format, args))

    End Sub

    <Extension()>
    Public Sub TraceOrWarningFormat(ByVal logger As SimpleLoggerBase, ByVal isWarning As Boolean, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)

        If logger Is Nothing Then Throw New ArgumentNullException(NameOf(logger))

        ' This works like the ParamArray overload above, but with the provider applied to every
        ' argument.
        TraceOrWarning(logger, isWarning, String.Format(provider, format, args))

    End Sub

#End Region

End Module
