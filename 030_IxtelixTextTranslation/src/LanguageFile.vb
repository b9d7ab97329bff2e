' Loads a message file as a list of TextLine records, each made from one 1024-character block. The
' path comes either from the caller or from GetFilePath, which builds it from the registry data
' directory for the product number in GetLabelsMessages.ProductNumber, the user's language and an
' optional suffix. Changing FileNameSuffix rebuilds the path and reloads, and FileError is set
' when the file does not exist.
Option Infer On
Imports System.IO
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' The <see cref="TextTranslation.LanguageFile"/> class contains the Lines for the 
''' translation
''' </summary>
Public Class LanguageFile
#Region "Class Declarations"

    ''' <summary>
    ''' Stays Nothing when GetFilePath meets a product number other than 21 or 25 and no path was
    ''' passed; File.Exists then returns False and FileError is set.
    ''' </summary>
    Private path As String
    Private _list As New TextLines
    Private _fileError As Boolean = False
    Private _fileNameSuffix As String

#End Region

#Region "Class Constructor"

    ''' <summary>
    ''' GetLabelsMessages.ProductNumber must be set before this runs; the suffix is still Nothing
    ''' here, so the name without suffix, such as msg_D.txt, is used.
    ''' </summary>
    Friend Sub New()
        GetFilePath()
    End Sub

    Public Sub New(ByVal filePath As String)
        path = filePath
        ReadFile()
    End Sub

#End Region

#Region "Class Properties"

    ''' <exclude></exclude>
    ''' <summary>
    ''' read only property List
    ''' </summary>
    Public ReadOnly Property List() As TextLines
        Get
            If _list Is Nothing Then _list = New TextLines
            Return _list
        End Get
    End Property

    ''' <exclude></exclude>
    ''' <summary>
    ''' Read or write the property FlieError
    ''' </summary>
    Public Property FileError() As Boolean
        Get
            Return _fileError
        End Get

        Set(ByVal value As Boolean)
            _fileError = value
        End Set
    End Property

    ''' <summary>
    ''' Optionaler Filename Suffix, um verschiedene Dateien zu lesen und die Sprache zu Lesen
    ''' </summary>
    Public Property FileNameSuffix() As String
        Get
            Return _fileNameSuffix
        End Get
        Set
            ' String.Equals treats Nothing and an empty string as different, so setting an empty
            ' suffix over Nothing still rebuilds the path and rereads the file.
            If Not String.Equals(_fileNameSuffix, Value) Then
                _fileNameSuffix = Value
                GetFilePath()
            End If
        End Set
    End Property

#End Region

#Region "Class Methods"

    ''' <exclude></exclude>
    ''' <summary>
    ''' Gets the path of the file for translation
    ''' What kind of direktory and filename are initalized
    ''' Optionale Sprach und optionaler Filetyp
    ''' </summary>
    Friend Sub GetFilePath()
        Select Case GetLabelsMessages.ProductNumber
            Case 21
                Dim dir As String = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\IXTELIX\Obolus\Projekt", "Datadir", ""))
                If dir Is Nothing Then
                    ' Nothing means the registry key is missing; leaving here skips ReadFile, so
                    ' List and FileError keep whatever an earlier read left.
                    Exit Sub
                Else
                    Dim language As String = CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\IXTELIX\Obolus\Projekt",
                                                               "Sprache", "D"))
                    ' An empty language value falls back to D, giving msg_D.txt or the suffixed
                    ' name ending in _D.txt.
                    If language Is Nothing OrElse String.IsNullOrEmpty(language) Then language = "D"
                    If String.IsNullOrWhiteSpace(_fileNameSuffix) Then
                        path = System.IO.Path.Combine(dir, "msg_" & language & ".txt")
                    Else
                        path = System.IO.Path.Combine(dir, "msg_" & _fileNameSuffix & "_" & language & ".txt")
                    End If
                End If
            Case 25
                Dim dir As String = CStr(Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\IXTELIX\Anlage\Projekt", "Datadir", ""))
                If dir Is Nothing Then
                    Exit Sub
                Else
                    Dim language As String = CStr(Registry.GetValue("HKEY_CURRENT_USER\Software\IXTELIX\Anlage\Projekt",
                                                               "Sprache", "D"))
                    If language Is Nothing OrElse String.IsNullOrEmpty(language) Then language = "D"
                    If String.IsNullOrWhiteSpace(_fileNameSuffix) Then
                        path = System.IO.Path.Combine(dir, "msg_" & language & ".txt")
                    Else
                        path = System.IO.Path.Combine(dir, "msg_" & _fileNameSuffix & "_" & language & ".txt")
                    End If
                End If
        End Select

        ' Runs for every product number that gets this far, including unmatched ones whose path
        ' stays as it was.
        ReadFile()

    End Sub

    ''' <exclude></exclude>
    ''' <remarks>Automatisch erstellter Kommentar</remarks>
    Public Sub ReadFile()
        Dim readLine As String
        Dim buffer(1024) As Char
        Dim enc1252 As Encoding = Encoding.GetEncoding(1252)

        _list.Clear()
        ' Starts at -1 so the first block gets number 0, the same numbering GetPutStrings uses for
        ' the byte offset 1024 * pos.
        Dim lineNumber As Integer = -1
        If File.Exists(path) Then
            Using sr As New StreamReader(path, enc1252)
                Do Until sr.EndOfStream
                    Dim count As Integer = sr.Read(buffer, 0, 1024)
                    readLine = New String(buffer, 0, count)

                    If readLine.Length < 1024 Then
                        ' A file whose length is not a multiple of 1024 ends here, after the
                        ' earlier whole blocks have already been added to the list.
                        Throw New InvalidOperationException("Linie hat die falsche länge!")
                    End If
                    lineNumber += 1
                    Dim textLine As New TextLine(readLine, lineNumber)
                    _list.Add(textLine)
                Loop
            End Using
        Else
            _fileError = True
        End If

    End Sub

#End Region
End Class
