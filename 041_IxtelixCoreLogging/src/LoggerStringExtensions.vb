Imports System
Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Extension methods on SimpleLoggerBase. They format a message with String.Format and pass it to
''' the matching level method: Debug, Error, Fatal, Info, Trace or Warning. Each level mirrors
''' String.Format's overloads: one, two or three arguments, a ParamArray, and the same four with an
''' IFormatProvider first. Only Error and Fatal add variants that take an Exception as the first
''' argument and forward it with the message.
''' </summary>
Public Module LoggerStringExtensions

#Region "System.Logging.Logger.DebugFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Debug level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' An extension method can be invoked on a Nothing reference. This check turns that into
        ' ArgumentNullException("logger") before any formatting, so the error names the receiver
        ' and not the format string. Every overload below repeats it as its first step.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' The text is built here, before Debug sees it. String.Format and each argument's ToString
        ' therefore run even when the logger then drops the message. Without a provider the
        ' current culture applies: 1234.5 with "{0:N1}" gives "1.234,5" under de-DE and "1,234.5"
        ' under en-US.
        logger.Debug(String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' Errors from String.Format are not caught. "{2}" with only arg0 and arg1 throws
        ' FormatException, and a Nothing format throws ArgumentNullException, so a faulty logging
        ' call throws into its caller.
        logger.Debug(String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' Three is the most positional arguments a fixed overload takes. A call with four or more
        ' binds to the ParamArray overload.
        logger.Debug(String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' The provider controls number and date formatting regardless of the thread culture.
        ' CultureInfo.InvariantCulture renders 1234.5 with "{0:N1}" as "1,234.5" on any machine.
        ' With a Nothing provider, String.Format uses the current culture.
        logger.Debug(String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Debug(String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Debug(String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' When an existing Object() array is passed, its elements fill {0}, {1} and so on in
        ' order. New Object() {"a", 3} with "{0}/{1}" logs "a/3". An index past the end of the
        ' array throws FormatException.
        logger.Debug(String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Debug level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub DebugFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' Same as the ParamArray overload above, with provider applied to every placeholder.
        logger.Debug(String.Format(provider, format, args))
    End Sub

#End Region

#Region "System.Logging.Logger.ErrorFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' Error level. A string as the first argument selects these message-only overloads. The
        ' forms that hand over an exception need the Exception as the first argument.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' An Exception given as arg0 is only merged into the text through its ToString, which
        ' includes type, message and stack trace. It is not passed to Error as an exception
        ' object.
        logger.[Error](String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' innerEx goes unchanged as the second argument of Error and is not checked here, so
        ' Nothing reaches Error as it is. The message is formatted before the exception is handed
        ' over.
        logger.[Error](String.Format(format, arg0), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(format, arg0, arg1), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' A call such as ErrorFormat(ex, "Order {0} failed", id) binds to this group because the
        ' first parameter is typed Exception. Putting the format string first selects the
        ' message-only overloads, and ex then becomes plain text.
        logger.[Error](String.Format(format, arg0, arg1, arg2), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' The parameter order is exception, provider, format, arguments. ErrorFormat(ex,
        ' CultureInfo.InvariantCulture, "Total {0:N2}", 12.5) logs "Total 12.50" together with ex.
        logger.[Error](String.Format(provider, format, arg0), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, arg0, arg1), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.[Error](String.Format(provider, format, arg0, arg1, arg2), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' With no arguments this overload still runs String.Format, so literal braces must be
        ' doubled. "Set {{a}}" logs "Set {a}", while "Set {a}" throws FormatException.
        logger.[Error](String.Format(format, args), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Error level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub ErrorFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' Provider, exception and ParamArray combined. The provider applies to every element of
        ' args.
        logger.[Error](String.Format(provider, format, args), innerEx)
    End Sub

#End Region

#Region "System.Logging.Logger.FatalFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' Fatal level, with the same overloads, order of parameters and logger check as Error.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' As with Error, an Exception passed as arg0 only becomes text. Use the innerEx overloads
        ' to hand the exception itself to Fatal.
        logger.Fatal(String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' innerEx goes as the second argument of Fatal, with no check of its own here.
        logger.Fatal(String.Format(format, arg0), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, arg0, arg1), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, arg0, arg1, arg2), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0, arg1), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, arg0, arg1, arg2), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(format, args), innerEx)
    End Sub

    ''' <summary>
    ''' Logs a message at Fatal level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="innerEx">The inner exception to log.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub FatalFormat(ByVal logger As SimpleLoggerBase, ByVal innerEx As Exception, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Fatal(String.Format(provider, format, args), innerEx)
    End Sub

#End Region

#Region "System.Logging.Logger.InfoFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Info level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' Info level. Like Debug, Trace and Warning, it has no overloads that take an Exception.
        ' Passing one as an argument only logs its text.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        ' Formatted eagerly with the current culture, the same as the Debug overloads.
        logger.Info(String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Info level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub InfoFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Info(String.Format(provider, format, args))
    End Sub

#End Region

#Region "System.Logging.Logger.TraceFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Trace level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' Trace level, with the same overloads as Info and no Exception variants.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Trace level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub TraceFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Trace(String.Format(provider, format, args))
    End Sub

#End Region

#Region "System.Logging.Logger.WarnFormat Implementations"
    
    ''' <summary>
    ''' Logs a message at Warn level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object)
        ' The region label says Warn, but these methods are named WarningFormat and call Warning,
        ' so callers must use those names.
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(provider, format, arg0))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(provider, format, arg0, arg1))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="arg0">The first argument to format.</param>
    ''' <param name="arg1">The second argument to format.</param>
    ''' <param name="arg2">The third argument to format.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal arg0 As Object, ByVal arg1 As Object, ByVal arg2 As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(provider, format, arg0, arg1, arg2))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format.
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(format, args))
    End Sub

    ''' <summary>
    ''' Logs a message at Warn level using string.Format using an <see cref="IFormatProvider">IFormatProvider</see>
    ''' </summary>
    ''' <param name="logger">The logger instance.</param>
    ''' <param name="provider">An <see cref="IFormatProvider">IFormatProvider</see> that returns culture-specific or other format information.</param>
    ''' <param name="format">The format string.</param>
    ''' <param name="args">The format arguments.</param>
    <System.Runtime.CompilerServices.Extension()> _
    Public Sub WarningFormat(ByVal logger As SimpleLoggerBase, ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object)
        If logger Is Nothing Then Throw New ArgumentNullException("logger")
        logger.Warning(String.Format(provider, format, args))
    End Sub

#End Region

    ''' <summary>
    ''' Renders an exception, its stack frames and its InnerException chain as multi-line text. It
    ''' returns Nothing, not an empty string, for a Nothing exception. indent counts nesting levels
    ''' at two spaces each, so indent 2 puts four spaces before each label line. Zero or less adds
    ''' no prefix. The result never ends with a line break, so callers that join it to other text
    ''' must add their own separator.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function CreateLogString(ex As Exception, Optional indent As Integer = 0) As String
        ' Only a direct call can reach this with Nothing. The recursive call below runs only after
        ' InnerException has been checked.
        If (ex Is Nothing) Then
            Return Nothing
        End If

        Dim sb As New StringBuilder()

        ' The prefix is rebuilt before every label line, and only label lines get it. If
        ' ex.Message holds line breaks, its later lines start at column zero. The > 0 test also
        ' keeps StrDup from getting a negative count, which it rejects with ArgumentException.
        If indent > 0 Then
            sb.Append(StrDup(indent * 2, " "c))
        End If

        ' Layout of one level at indent 1, with one frame that has source information: "  Message:
        ' Not found", "  Exception: KeyNotFoundException", "  Type: Sample.Store", "  Method:
        ' Int32 Get(System.String)", "  File: Store.vb", "  Linenumber: 42".
        sb.Append("Message: ")
        sb.AppendLine(ex.Message)

        If indent > 0 Then
            sb.Append(StrDup(indent * 2, " "c))
        End If

        sb.Append("Exception: ")
        ' This is the short type name, without its namespace. No line break follows yet. One is
        ' added only when frames exist, so an exception with no frames ends on this unterminated
        ' line.
        sb.Append(ex.[GetType]().Name)
        ' True asks for file names and line numbers. They are filled in only when debug symbols
        ' for the frame's module can be loaded. Otherwise HasSource is False for that frame.
        Dim st As System.Diagnostics.StackTrace = New System.Diagnostics.StackTrace(ex, True)
        ' An exception that was never thrown has no frames, and GetFrames can then return Nothing.
        ' The check below covers both Nothing and an empty array.
        Dim sf As System.Diagnostics.StackFrame() = st.GetFrames()

        If (Not sf Is Nothing) AndAlso (sf.Length > 0) Then
            ' i counts the frames already written, so the separator at the end of the loop goes
            ' between frames and never after the last one.
            Dim i As Int32 = 0
            ' Ends the "Exception:" line, but only when at least one frame follows.
            sb.AppendLine()
            For Each frame In sf
                i = i + 1

                If indent > 0 Then
                    sb.Append(StrDup(indent * 2, " "c))
                End If

                sb.Append("Type: ")
                ' This is the full name of the declaring type, namespace included, unlike the
                ' short exception name above. A frame of generated code (a compiled expression, a
                ' runtime wrapper) has no declaring type, or no method at all, and leaves it blank.
                sb.AppendLine(frame.GetMethod()?.DeclaringType?.FullName)

                If indent > 0 Then
                    sb.Append(StrDup(indent * 2, " "c))
                End If

                ' MemberType renders as "Method" or "Constructor", and the method's ToString adds
                ' return and parameter types, so the line reads like "Method: Void Save(Int32)".
                sb.Append(frame.GetMethod()?.MemberType.ToString)
                sb.Append(": ")
                sb.Append(frame.GetMethod()?.ToString)

                ' A frame without source information stays at two lines, Type and member. With
                ' source information, File and Linenumber follow on their own lines.
                If frame.HasSource Then
                    sb.AppendLine()

                    If indent > 0 Then
                        sb.Append(StrDup(indent * 2, " "c))
                    End If

                    sb.Append("File: ")
                    sb.AppendLine(frame.GetFileName)

                    If indent > 0 Then
                        sb.Append(StrDup(indent * 2, " "c))
                    End If

                    sb.Append("Linenumber: ")
                    ' No line break is added here. The separator below, or the caller, supplies
                    ' it.
                    sb.Append(frame.GetFileLineNumber.ToString)
                End If

                ' With three frames, i runs 1, 2, 3, and a line break follows only the first two.
                ' The frame block therefore has no trailing line break.
                If i <> sf.Length Then
                    sb.AppendLine()
                End If
            Next
        End If

        ' Only the InnerException chain is followed. Each level is rendered by a recursive call
        ' with indent + 1, so the recursion is as deep as the chain is long. The first AppendLine
        ' ends the last frame or "Exception:" line, and the second leaves one blank line before
        ' the header.
        If ex.InnerException IsNot Nothing Then
            sb.AppendLine()
            sb.AppendLine()

            If indent > 0 Then
                sb.Append(StrDup(indent * 2, " "c))
            End If

            ' The header uses this level's indent and the nested text one more. At indent 0 the
            ' header starts at column zero, and the inner "Message:" line starts after two spaces.
            sb.AppendLine("Inner Exception:")
            ' Append, not AppendLine, so the nested text's missing trailing line break carries
            ' through to the final result.
            sb.Append(CreateLogString(ex.InnerException, indent + 1))
        End If

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Turns a Boolean into display text for log lines, with the German defaults "Ja" and "Nein".
    ''' Passing yesText or noText overrides them: False with noText "No" returns "No". The chosen
    ''' text is returned as given, including Nothing. It does not consult the current culture or
    ''' LoggerStrings.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToLogLocalizedOutput(value As Boolean, Optional yesText As String = "Ja", Optional noText As String = "Nein") As String
        Dim result As String

        If value = True Then
            result = yesText
        Else
            result = noText
        End If

        Return result
    End Function

End Module

''' <summary>
''' Strongly typed accessor for the LoggerStrings resources. Each property looks its string up by
''' key at the time it is read, with no caching of the values.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "18.0.0.0"),
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
Friend Class LoggerStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>
    Friend Sub New()
        MyBase.New()
    End Sub

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' The manager is created on first use without a lock. Two threads arriving together
            ' may each build one, and whichever assignment lands last is kept. Both read the same
            ' resources.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the resource as embedded in this assembly, namespace
                ' included. If that resource is renamed or moved, the first lookup throws
                ' MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Ixtelix.Core.Logging.LoggerStrings", GetType(LoggerStrings).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            ' Nothing, the default, makes every lookup use the current UI culture. Setting a
            ' culture forces all properties to that culture.
            Return resourceCulture
        End Get
        Set(value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    Friend Shared ReadOnly Property Count() As String
        Get
            ' GetString returns Nothing when the key is absent from every culture it falls back
            ' through. Renaming a resource entry without changing the key string here makes the
            ' property return Nothing.
            Return ResourceManager.GetString("Count", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameDebug() As String
        Get
            Return ResourceManager.GetString("LogLevelNameDebug", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameError() As String
        Get
            Return ResourceManager.GetString("LogLevelNameError", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameFatal() As String
        Get
            Return ResourceManager.GetString("LogLevelNameFatal", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameInfo() As String
        Get
            Return ResourceManager.GetString("LogLevelNameInfo", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameTrace() As String
        Get
            Return ResourceManager.GetString("LogLevelNameTrace", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameUnknown() As String
        Get
            Return ResourceManager.GetString("LogLevelNameUnknown", resourceCulture)
        End Get
    End Property

    Friend Shared ReadOnly Property LogLevelNameWarning() As String
        Get
            Return ResourceManager.GetString("LogLevelNameWarning", resourceCulture)
        End Get
    End Property
End Class
